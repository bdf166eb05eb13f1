Imports System.Drawing.Drawing2D
Imports HelixPile.ObbeNia

Partial Module WalerAnalysis

    Partial Public Class Waler
        ''' <summary>
        ''' Works out joint geometry for a waler and draws its joints with GDI+. getPinOffset
        ''' measures how far a strut pin sits from one node of this waler: it moves this waler's
        ''' axis and a neighbouring waler's axis sideways by widths that depend on joint type,
        ''' intersects the two moved lines, and measures back along this waler's axis. getJoints
        ''' turns the HYDcomponents lengths into a running list of joint stations, with the
        ''' component type on each side of every station. drawJoints feeds those stations through
        ''' getDeepScreenCoord to build one plate outline per side of each station, which it both
        ''' paints and returns. Both getPinOffset and drawJoints read BinaryResources values and
        ''' project model collections, so those must be loaded before either is called.
        ''' </summary>
        Public Const Active As Int32 = 1

        ''' <summary>
        ''' Gets strut offset from start/end node
        ''' </summary>
        ''' <param name="ifStart">Flag indicating if start or end node to be considered</param>
        Public Function getPinOffset(ifStart As Boolean, ByRef gi As CountryLookup.ProjectModel) As Object

            ' res starts from a resource double, but every path that reaches the final Return
            ' inside the With block overwrites it at the distance step.
            Dim res As Double = BinaryResources.GetDouble(8)
            Dim ifActingOnStartFirst As Boolean

            ' The neighbour is read from EndWalerIndex when the start is asked for and from
            ' StartWalerIndex otherwise; the code pairs them this way, so keep the pairing if
            ' either branch changes.
            Dim waler_i As Int32
            If ifStart Then
                waler_i = Me.EndWalerIndex
            Else
                waler_i = Me.StartWalerIndex
            End If

            ' When there is no usable neighbour index, the method returns a boxed Int32 instead of
            ' a Double, so callers that convert the Object result must accept both.
            If waler_i < BinaryResources.GetInt(1) Then
                Return BinaryResources.GetInt(1)
            End If

            Dim strt_str As BeamJackModule.JackBeam
            Dim end_str As BeamJackModule.JackBeam

            Dim strtComp As BeamJackModule.JointDimensions
            Dim endComp As BeamJackModule.JointDimensions
            Dim strtCompType As Int32
            Dim endCompType As Int32
            Dim strtCompLateral As Int32
            Dim endCompLateral As Int32
            ' Inside this block, members with a leading dot belong to the neighbour waler
            ' gi.Walers(waler_i), and bare members belong to this waler; mixing them up swaps
            ' which axis gets which width.
            With gi.Walers(waler_i)
                ' strt_str is the connector at this waler's own WL_Index, and end_str is the
                ' connector at the neighbour's WL_Index, both taken from the same gi.Connectors2
                ' list.
                strt_str = gi.Connectors2(WL_Index)
                end_str = gi.Connectors2(.WL_Index)

                ' ifActingOnStartFirst records which end of the neighbour touches the node being
                ' measured: the neighbour's start and end nodes are compared with this waler's end
                ' node (ifStart) or start node, and each match sets a different resource flag.
                If ifStart Then
                    If .StartNodeId() = EndNodeId() Then
                        ifActingOnStartFirst = ((BinaryResources.GetInt(1) And &HFF) <> 0)
                    ElseIf .EndNodeId() = EndNodeId() Then
                        ifActingOnStartFirst = ((BinaryResources.GetInt(0) And &HFF) <> 0)
                    Else
                        ' Neither end of the neighbour shares the node here, so the flag falls
                        ' back to comparing ifStart, as 1 or 0, with a resource integer.
                        ifActingOnStartFirst = (If(ifStart, 1, 0) = BinaryResources.GetInt(1))
                    End If
                Else
                    If .StartNodeId() = StartNodeId() Then
                        ifActingOnStartFirst = ((BinaryResources.GetInt(1) And &HFF) <> 0)
                    ElseIf .EndNodeId() = StartNodeId() Then
                        ifActingOnStartFirst = ((BinaryResources.GetInt(0) And &HFF) <> 0)
                    Else
                        ifActingOnStartFirst = (If(ifStart, 1, 0) = BinaryResources.GetInt(1))
                    End If
                End If


                ' For this waler, EndJoint is used only when the strut is locked and
                ' EndJointUseMainType matches the resource flag; otherwise StartJoint is used, and
                ' MidJoint is used when the start is not asked for. VB And evaluates both
                ' operands, so IsLocked is read even when the second test fails.
                If ifStart Then
                    If strt_str.IsLocked And If(Me.EndJointUseMainType, 1, 0) = BinaryResources.GetInt(1) Then
                        strtComp = strt_str.EndJoint
                        strtCompType = strt_str.EndJoint.Type
                    Else
                        strtComp = strt_str.StartJoint
                        strtCompType = strt_str.StartJoint.Type
                    End If
                Else
                    strtComp = strt_str.MidJoint
                    strtCompType = strt_str.MidJoint.Type
                End If

                ' The same joint-selection rule is applied to the neighbour's connector, using the
                ' neighbour's own EndJointUseMainType and keyed by which of its ends faces the
                ' node.
                If ifActingOnStartFirst Then
                    If end_str.IsLocked And If(.EndJointUseMainType, 1, 0) = BinaryResources.GetInt(1) Then
                        endComp = end_str.EndJoint
                        endCompType = end_str.EndJoint.Type
                    Else
                        endComp = end_str.StartJoint
                        endCompType = end_str.StartJoint.Type
                    End If
                Else
                    endComp = end_str.MidJoint
                    endCompType = end_str.MidJoint.Type
                End If


                ' The lateral type comes from the end type of the last or the first HYDcomponent.
                ' When the list is too short for the guard, strtCompLateral keeps its Int32
                ' default of 0, and that 0 is what getWidthByType receives.
                If ifStart Then
                    If Me.HYDcomponents.Count > BinaryResources.GetInt(1) Then
                        strtCompLateral = Me.HYDcomponents(HYDcomponents.Count - BinaryResources.GetInt(0)).getTypeAtStartEnd(BinaryResources.GetInt(0))
                    End If
                Else
                    If Me.HYDcomponents.Count > BinaryResources.GetInt(1) Then
                        strtCompLateral = Me.HYDcomponents(BinaryResources.GetInt(1)).getTypeAtStartEnd(BinaryResources.GetInt(1))
                    End If
                End If

                ' The neighbour's lateral type is chosen the same way, from its own HYDcomponents,
                ' with the end picked by ifActingOnStartFirst.
                If ifActingOnStartFirst Then

                    If .HYDcomponents.Count > BinaryResources.GetInt(1) Then
                        endCompLateral = .HYDcomponents(.HYDcomponents.Count - BinaryResources.GetInt(0)).getTypeAtStartEnd(BinaryResources.GetInt(0))
                    End If
                Else
                    If .HYDcomponents.Count > BinaryResources.GetInt(1) Then
                        endCompLateral = .HYDcomponents(BinaryResources.GetInt(1)).getTypeAtStartEnd(BinaryResources.GetInt(1))
                    End If
                End If

                ' D1 and D2 start as widths looked up by lateral type and are then adjusted by
                ' joint type in a fixed order: one type divides by a resource double, two types
                ' replace the value with the joint Width, and one type adds Width divided by the
                ' same double.
                Dim D1 As Double = getWidthByType(strtCompLateral, gi.Connectors2, gi.GeneralInfo)
                Dim D2 As Double = getWidthByType(endCompLateral, gi.Connectors2, gi.GeneralInfo)

                If strtCompType = BinaryResources.GetInt(0) Then D1 = D1 / BinaryResources.GetDouble(11)
                If endCompType = BinaryResources.GetInt(0) Then D2 = D2 / BinaryResources.GetDouble(11)

                ' This replacement throws away any earlier division, so moving it above the
                ' division changes the result whenever the type tests overlap.
                If strtCompType = BinaryResources.GetInt(2) Or strtCompType = BinaryResources.GetInt(15) Then
                    D1 = strtComp.Width
                End If

                If endCompType = BinaryResources.GetInt(2) Or endCompType = BinaryResources.GetInt(15) Then
                    D2 = endComp.Width
                End If

                If strtCompType = BinaryResources.GetInt(3) Then
                    D1 = D1 + strtComp.Width / BinaryResources.GetDouble(11)
                End If

                If endCompType = BinaryResources.GetInt(3) Then
                    D2 = D2 + endComp.Width / BinaryResources.GetDouble(11)
                End If

                ' cnt1 is this waler's axis from its start node to its end node, and cnt2 is the
                ' neighbour's axis. Each is moved sideways by its width before the two moved lines
                ' are intersected.
                Dim cnt1 As New slineType(gi.Nodes(StartNodeId()).X, gi.Nodes(StartNodeId()).Y, gi.Nodes(EndNodeId()).X, gi.Nodes(EndNodeId()).Y, TextDecoder.Decode("", 62392), TextDecoder.Decode("", 58554))

                Dim cn1 = cnt1.calcOffset(D1)

                Dim cnt2 As New slineType(gi.Nodes(.StartNodeId()).X, gi.Nodes(.StartNodeId()).Y, gi.Nodes(.EndNodeId()).X, gi.Nodes(.EndNodeId()).Y, TextDecoder.Decode("", 62392), TextDecoder.Decode("", 58554))
                Dim cn2 = cnt2.calcOffset(D2)

                ' The intersection of the two offset lines is projected back onto the unshifted
                ' axis cnt1, so the result is measured along this waler itself rather than along
                ' the offset line.
                Dim pintCn12 = cn1.calcIntersectionWithLine(cn2)
                Dim p_cnt1 = pintCn12.projectOnLine(cnt1)

                If ifStart Then
                    ' The distance runs from the end node when the start is asked for and from the
                    ' start node otherwise, matching the node chosen for the neighbour test above.
                    ' Z is set to the same resource double that res started from.
                    res = p_cnt1.distanceToVertex(New sVertexType(gi.Nodes(EndNodeId()).X, gi.Nodes(EndNodeId()).Y, BinaryResources.GetDouble(8)))
                Else
                    res = p_cnt1.distanceToVertex(New sVertexType(gi.Nodes(StartNodeId()).X, gi.Nodes(StartNodeId()).Y, BinaryResources.GetDouble(8)))
                End If

                ' Only the joint type that widened D1 by half its Width also adds a share of
                ' PinOffset on top of the measured distance.
                If strtCompType = BinaryResources.GetInt(3) Then
                    res += strtComp.PinOffset / BinaryResources.GetDouble(11)
                End If

                Return res


            End With

        End Function

        ''' <summary>
        ''' Gets all joint stations and optionally the types of components affecting piles.
        ''' </summary>
        ''' <param name="considerExterior">True for joints outside of the pile profile (pinjoint)</param>
        ''' <param name="Types1">Types at start of joints</param>
        ''' <param name="Types2">Types at end of joints</param>
        Public Function getJoints(startStation As Double,
                                   considerExterior As Boolean,
                                   ByRef Types1 As List(Of Integer),
                                   ByRef Types2 As List(Of Integer)) As List(Of Double)


            ' Type collection is turned off when either list is Nothing; VB Or evaluates both
            ' tests. When both lists are given, they are cleared, so their old contents are
            ' replaced and never appended to.
            Dim ifconsiderType As Boolean
            If IsNothing(Types1) Or IsNothing(Types2) Then
                ifconsiderType = ((BinaryResources.GetInt(1) And &HFF) <> 0)
            Else
                ifconsiderType = ((BinaryResources.GetInt(0) And &HFF) <> 0)
                Types1.Clear()
                Types2.Clear()
            End If


            ' currL is a running station that starts at startStation and grows by each component
            ' length, so every joint station is a cumulative sum of lengths.
            Dim res = New List(Of Double)
            Dim currL = startStation

            ' With too few HYDcomponents, the method returns an empty list, and any Types lists
            ' passed in are left cleared.
            If HYDcomponents.Count > BinaryResources.GetInt(0) Then
                ' With considerExterior, the start station itself becomes a joint, and the -1 in
                ' Types1 marks that no component lies before it.
                If considerExterior Then
                    res.Add(currL)
                    If ifconsiderType Then
                        Types1.Add(-1)
                        Types2.Add(HYDcomponents(BinaryResources.GetInt(1)).getTypeAtStartEnd(BinaryResources.GetInt(1)))
                    End If
                End If
                ' currL moves past the component at index GetInt(1) whether or not the exterior
                ' station was added. For example, startStation 10 and a Length of 2 give 12, the
                ' first station the loop records.
                currL += HYDcomponents(BinaryResources.GetInt(1)).Length
            Else
                Return res
            End If

            ' Each pass first records the station where the component at i begins and then adds
            ' its length. Types1 takes an end type from the previous component and Types2 takes
            ' one from the current component, so each station carries the types on both of its
            ' sides.
            For i As Integer = BinaryResources.GetInt(0) To HYDcomponents.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                res.Add(currL)
                currL += HYDcomponents(i).Length
                If ifconsiderType Then
                    Types1.Add(HYDcomponents(i - BinaryResources.GetInt(0)).getTypeAtStartEnd(BinaryResources.GetInt(0)))
                    Types2.Add(HYDcomponents(i).getTypeAtStartEnd(BinaryResources.GetInt(1)))
                End If
            Next

            ' The closing exterior station sits after the last component's length, with -1 in
            ' Types2 because nothing follows it. All three lists stay aligned by index, which
            ' drawJoints relies on when it reads Join1(i) and Join2(i).
            If considerExterior Then
                res.Add(currL)
                If ifconsiderType Then
                    Types1.Add(HYDcomponents(HYDcomponents.Count - BinaryResources.GetInt(0)).getTypeAtStartEnd(BinaryResources.GetInt(0)))
                    Types2.Add(-1)
                End If
            End If


            Return res
        End Function

        ''' <summary>
        ''' IsAtJoint stays False unless the loop returns early. RelX and corrErr are passed ByRef
        ''' but are only read, and a list too short for the guard yields False without scanning.
        ''' </summary>
        Public Function IsAtJoint(JoinStations As List(Of Double), ByRef RelX As Double, ByRef corrErr As Double) As Boolean
            IsAtJoint = False
            If JoinStations.Count > BinaryResources.GetInt(1) Then
                For i As Integer = BinaryResources.GetInt(1) To JoinStations.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' Each bound test is negated, turned into 1 or 0 and compared with a resource
                    ' integer; the function returns on the first station where both comparisons
                    ' hold, using GetInt(0) <> 0 as the result.
                    If (If(Not (RelX >= JoinStations(i) - corrErr), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (RelX <= JoinStations(i) + corrErr), 1, 0) = BinaryResources.GetInt(1)) Then
                        Return BinaryResources.GetInt(0) <> 0
                    End If
                Next


            End If
        End Function

        ''' <summary>
        ''' Maps a model point to screen pixels, with (Xmin, Ymax) landing on (x0, y0) and Y flipped
        ''' because screen Y grows downward. For example, x0=100, RelX=5, Xmin=2, XScale=10 gives
        ''' X=130, and y0=50, RelY=3, Ymax=8, YScale=10 gives Y=50-(-5*10)=100.
        ''' </summary>
        Public Function getDeepScreenCoord(RelX As Double, RelY As Double, ByVal x0 As Double, y0 As Double, ByRef CurrMapper As GraphDrawing2.GraphSettings) As sVertexType
            Return New sVertexType With {.X = x0 + (RelX - CurrMapper.Xmin) * CurrMapper.XScale, .Y = y0 - (RelY - CurrMapper.Ymax) * CurrMapper.YScale}
        End Function

        ''' <summary>
        ''' Forwards only X and Y to the main overload, so Z is dropped; v is ByRef but is not
        ''' changed.
        ''' </summary>
        Public Function getDeepScreenCoord(ByRef v As sVertexType, x0 As Double, y0 As Double, ByRef CurrMapper As GraphDrawing2.GraphSettings) As sVertexType
            Return getDeepScreenCoord(v.X, v.Y, x0, y0, CurrMapper)
        End Function

        ''' <summary>
        ''' Same forwarding for a node: its X and Y become model coordinates, and nothing else of
        ''' the node is used.
        ''' </summary>
        Public Function getDeepScreenCoord(ByRef v As NodeTools.Node, x0 As Double, y0 As Double, ByRef CurrMapper As GraphDrawing2.GraphSettings) As sVertexType
            Return getDeepScreenCoord(v.X, v.Y, x0, y0, CurrMapper)
        End Function

        ''' <summary>
        ''' Convenience overload: it looks up this waler's start and end nodes by id and passes
        ''' gi.Connectors2 and gi.GeneralInfo to the full drawJoints.
        ''' </summary>
        Public Function drawJoints(ByVal grph As Graphics,
                                   ByRef currStrutHYSEC As BeamJackModule.JackBeam, PILE_x0 As Double, PILE_z0 As Double, ByRef curMapper As GraphDrawing2.GraphSettings,
                                   ByRef gi As CountryLookup.ProjectModel) As List(Of GraphicsPath)

            Dim sn1 As NodeTools.Node = gi.Nodes(StartNodeId())
            Dim sn2 As NodeTools.Node = gi.Nodes(EndNodeId())
            Return Me.drawJoints(grph,
                                   currStrutHYSEC, PILE_x0, PILE_z0, curMapper,
                                   sn1, sn2,
                                     gi.Connectors2,
                                   gi.GeneralInfo)
        End Function

        ''' <summary>
        ''' Paints every joint plate and pin straight onto grph, and also returns the plate
        ''' outlines. currStrutHYSEC is never read; the strut drawn is HYSEC at WL_Index.
        ''' </summary>
        Public Function drawJoints(ByVal grph As Graphics,
                           ByRef currStrutHYSEC As BeamJackModule.JackBeam, PILE_x0 As Double, PILE_z0 As Double, ByRef curMapper As GraphDrawing2.GraphSettings,
                           ByRef sn1 As NodeTools.Node,
                           ByRef sn2 As NodeTools.Node,
                             ByRef HYSEC As List(Of BeamJackModule.JackBeam),
                           ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As List(Of GraphicsPath)

            ' res gathers one GraphicsPath per plate drawn. The paths are returned without being
            ' disposed, so the caller owns them.
            Dim res As New List(Of GraphicsPath)
            Dim Join1 As New List(Of Integer)
            Dim Join2 As New List(Of Integer)

            ' Stations start at LpinOffsetStart, and the non-Nothing Join1 and Join2 make
            ' getJoints fill in the type on each side of every station, indexed in step with
            ' JnsL1.
            Dim JnsL1 = getJoints(Me.LpinOffsetStart, BinaryResources.GetInt(0) <> 0, Join1, Join2)

            ' Only XScale is used to turn model lengths into pixels for pin circles, so a circle
            ' keeps one size even when XScale and YScale differ.
            Dim PntDist = curMapper.XScale

            Dim PuntoIniziale = New sVertexType(sn1.X, sn1.Y, sn1.Z)
            Dim PuntoFin = New sVertexType(sn2.X, sn2.Y, sn2.Z)
            ' ang1N2 is the start-to-end direction in degrees. Offsets along the strut use it
            ' directly, and offsets across the strut add or subtract a resource angle.
            Dim ang1N2 = PuntoIniziale.ThemBproper(PuntoFin).getAngleDeg()

            Dim CurrStrut = HYSEC(Me.WL_Index)
            For i As Integer = BinaryResources.GetInt(1) To JnsL1.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                Dim locStationN1 = JnsL1(i)
                Dim netwithpin As Double
                Dim locComponent As BeamJackModule.JointDimensions
                ' Index 0 is tested with a literal while the loop starts at GetInt(1). The last
                ' station follows the same locked/EndJointUseMainType rule as getPinOffset, and
                ' every other station uses StartJoint.
                If i = 0 Then
                    locComponent = CurrStrut.MidJoint
                ElseIf i = JnsL1.Count - BinaryResources.GetInt(0) Then
                    If CurrStrut.IsLocked And If(Me.EndJointUseMainType, 1, 0) = BinaryResources.GetInt(1) Then
                        locComponent = CurrStrut.EndJoint
                    Else
                        locComponent = CurrStrut.StartJoint
                    End If
                Else
                    locComponent = CurrStrut.StartJoint
                End If

                ' Linner, LbaseFlange and Louter become netwithpin, totothickness and
                ' netthickness, the three plate lengths every case below uses.
                netwithpin = locComponent.Linner
                Dim totothickness = locComponent.LbaseFlange
                Dim netthickness = locComponent.Louter
                ' Pin circle size in pixels: for example, XScale 2, Dpin 0.5 and Span 10 give 10,
                ' and each pin rectangle starts that far left of and above its centre point.
                Dim PinOffBAse = PntDist * locComponent.Dpin * GeneralInfo.Span


                Dim sDx As Int32
                ' L marks the side: -1 reads Join1, and the other value reads Join2. A -1 type
                ' means no component on that side, so nothing is drawn there. Multiplying offsets
                ' by L mirrors each plate across the station.
                For L As Integer = -1 To BinaryResources.GetInt(0) Step BinaryResources.GetInt(3)
                    Dim pltcolor As Brush
                    If L = -1 Then
                        If Join1(i) = -1 Then Continue For
                        sDx = Join1(i)
                    Else
                        If Join2(i) = -1 Then Continue For
                        sDx = Join2(i)
                    End If

                    Dim cmp As SteelBeamXml.SteelBeamSection
                    ' The side's component type picks both the fill colour and the steel section
                    ' whose depth and flange thickness size the plate; any value beyond the listed
                    ' ones falls back to PrimaryBeam in yellow.
                    Select Case sDx - BinaryResources.GetInt(0)
                        Case 0
                            pltcolor = Brushes.Red
                            cmp = CurrStrut.JackBeamB
                        Case 1
                            pltcolor = Brushes.Yellow
                            cmp = CurrStrut.JackBeamA
                        Case 2
                            pltcolor = Brushes.Orange
                            cmp = CurrStrut.SecondaryBeam
                        Case Else
                            pltcolor = Brushes.Yellow
                            cmp = CurrStrut.PrimaryBeam
                    End Select

                    ' Section depth and flange thickness are scaled by Span, and p1 is the station
                    ' point measured along the axis from the start node.
                    Dim Dflange = cmp.D * GeneralInfo.Span
                    Dim bflange = cmp.tf * GeneralInfo.Span
                    Dim p1 = PuntoIniziale.themA_deg(ang1N2, locStationN1)

                    ' Only joint types 0 to 4 draw anything, and any other type is skipped
                    ' silently for both sides.
                    Select Case locComponent.Type
                        Case 0
                            ' The pin circle here is sized from StartJoint.Width even when
                            ' locComponent is the MidJoint or the EndJoint.
                            Dim offset_2 = CurrStrut.StartJoint.Width
                            Dim pinOffsetScreen = PntDist * offset_2

                            Dim minomin2 As Double = totothickness
                            Dim minomin1 As Double = netthickness

                            ' For the SecondaryBeam type, SecondaryLength trims the plate, and the
                            ' first matching branch wins. Shorter than netwithpin skips this side.
                            ' Shorter than totothickness collapses both limits to netwithpin.
                            ' Shorter than netthickness only raises the inner limit.
                            If sDx = BinaryResources.GetInt(2) Then
                                If CurrStrut.SecondaryLength < netwithpin Then
                                    Continue For
                                ElseIf CurrStrut.SecondaryLength < totothickness Then
                                    minomin1 = netwithpin
                                    minomin2 = netwithpin
                                ElseIf CurrStrut.SecondaryLength < netthickness Then
                                    minomin1 = totothickness
                                End If
                            End If

                            ' p3 sits across the strut at the section depth, and flw1 and flw2
                            ' straddle it by offset_2; the plate corners are then stepped along
                            ' the axis by L times the limits.
                            Dim p3 = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), Dflange)

                            Dim p1scr = getDeepScreenCoord(p3, PILE_x0, PILE_z0, curMapper)
                            Dim flw1 = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), Dflange - offset_2)
                            Dim flw2 = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), Dflange + offset_2)

                            Dim flw1scr = getDeepScreenCoord(flw1, PILE_x0, PILE_z0, curMapper)
                            Dim flw2scr = getDeepScreenCoord(flw2, PILE_x0, PILE_z0, curMapper)
                            Dim flw1flscr = getDeepScreenCoord(flw1.themA_deg(ang1N2 - BinaryResources.GetDouble(198), bflange), PILE_x0, PILE_z0, curMapper)
                            Dim newDBflange = flw1.themA_deg(ang1N2, L * netwithpin)
                            Dim newDBflangescr = getDeepScreenCoord(newDBflange, PILE_x0, PILE_z0, curMapper)
                            Dim newDBflangeflscr = getDeepScreenCoord(newDBflange.themA_deg(ang1N2 - BinaryResources.GetDouble(198), bflange), PILE_x0, PILE_z0, curMapper)

                            Dim p5 = p3.themA_deg(ang1N2, L * minomin2)
                            Dim p4 = p3.themA_deg(ang1N2, L * minomin1)
                            Dim p5scr = getDeepScreenCoord(p5, PILE_x0, PILE_z0, curMapper)
                            Dim p4scr = getDeepScreenCoord(p4, PILE_x0, PILE_z0, curMapper)
                            Dim p5flscr = getDeepScreenCoord(p5.themA_deg(ang1N2 - BinaryResources.GetDouble(198), bflange), PILE_x0, PILE_z0, curMapper)
                            Dim p4flscr = getDeepScreenCoord(p4.themA_deg(ang1N2 - BinaryResources.GetDouble(198), bflange), PILE_x0, PILE_z0, curMapper)
                            Dim p6 = flw2.themA_deg(ang1N2, L * minomin1)

                            Dim p6scr = getDeepScreenCoord(p6, PILE_x0, PILE_z0, curMapper)
                            ' The square starts pinOffsetScreen left of and above p1scr, and its
                            ' side is pinOffsetScreen times a resource double.
                            Dim Rectang As RectangleF = New RectangleF(CSng(p1scr.X - pinOffsetScreen), CSng(p1scr.Y - pinOffsetScreen), CSng(pinOffsetScreen * BinaryResources.GetDouble(11)), CSng(pinOffsetScreen * BinaryResources.GetDouble(11)))
                            Dim lls As New GraphicsPath
                            lls.AddLine(New PointF(CSng(flw1scr.X), CSng(flw1scr.Y)), New PointF(CSng(flw1flscr.X), CSng(flw1flscr.Y)))
                            lls.AddLine(New PointF(CSng(flw1flscr.X), CSng(flw1flscr.Y)), New PointF(CSng(newDBflangeflscr.X), CSng(newDBflangeflscr.Y)))
                            lls.AddLine(New PointF(CSng(p5flscr.X), CSng(p5flscr.Y)), New PointF(CSng(p4flscr.X), CSng(p4flscr.Y)))
                            lls.AddLine(New PointF(CSng(p6scr.X), CSng(p6scr.Y)), New PointF(CSng(flw2scr.X), CSng(flw2scr.Y)))

                            ' critical is only stroked, as two separate lines, and is neither
                            ' filled nor returned.
                            Dim critical As New GraphicsPath
                            critical.AddLine(New PointF(CSng(flw1scr.X), CSng(flw1scr.Y)), New PointF(CSng(newDBflangescr.X), CSng(newDBflangescr.Y)))
                            critical.AddLine(New PointF(CSng(p5scr.X), CSng(p5scr.Y)), New PointF(CSng(p4scr.X), CSng(p4scr.Y)))

                            grph.FillEllipse(pltcolor, Rectang)
                            grph.DrawEllipse(Pens.Black, Rectang)

                            grph.FillPath(pltcolor, lls)
                            grph.DrawPath(Pens.Black, lls)

                            grph.DrawPath(Pens.Black, critical)

                            ' The figure is closed only after it has been painted: FillPath
                            ' already treats it as closed, while DrawPath drew it open, and the
                            ' returned path is closed.
                            lls.CloseFigure()

                            res.Add(lls)
                            ' The gray pin is drawn only when L equals the resource value or the
                            ' station has no component on its Join2 side.
                            If L = BinaryResources.GetInt(0) Or Join2(i) = -1 Then
                                grph.FillEllipse(Brushes.Gray, New RectangleF(CSng(p1scr.X - PinOffBAse), CSng(p1scr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))
                                grph.DrawEllipse(Pens.Black, New RectangleF(CSng(p1scr.X - PinOffBAse), CSng(p1scr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))
                            End If

                        Case 1
                            ' The pin sits across the strut at depth divided by a resource double.
                            ' The plate is the segment p1→p4 moved across by totothickness,
                            ' netwithpin and netthickness, each scaled by L.
                            Dim p3 = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), Dflange / BinaryResources.GetDouble(11))
                            Dim p4 = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), Dflange)
                            Dim p3scr = getDeepScreenCoord(p3, PILE_x0, PILE_z0, curMapper)

                            Dim infl = New slineType(p1, p4, TextDecoder.Decode("", 60741), TextDecoder.Decode("", 61002)).calcOffset(-totothickness * L)
                            Dim outfl = infl.calcOffset(netwithpin * L)
                            Dim infl2 = infl.calcOffset(netthickness * L)

                            ' Two points at resource fractions along infl2 form the inner edge
                            ' between the outer-line ends.
                            Dim newatD01 = infl2.getPointAtDistanceFraction(BinaryResources.GetDouble(430))
                            Dim newatD11 = infl2.getPointAtDistanceFraction(BinaryResources.GetDouble(431))

                            Dim p1infl = getDeepScreenCoord(infl.Vertices(BinaryResources.GetInt(1)), PILE_x0, PILE_z0, curMapper)
                            Dim p0infl = getDeepScreenCoord(infl.Vertices(BinaryResources.GetInt(0)), PILE_x0, PILE_z0, curMapper)
                            Dim p0outfl = getDeepScreenCoord(outfl.Vertices(BinaryResources.GetInt(1)), PILE_x0, PILE_z0, curMapper)
                            Dim p1outfl = getDeepScreenCoord(outfl.Vertices(BinaryResources.GetInt(0)), PILE_x0, PILE_z0, curMapper)
                            Dim newatD0 = getDeepScreenCoord(newatD01, PILE_x0, PILE_z0, curMapper)
                            Dim newatD1 = getDeepScreenCoord(newatD11, PILE_x0, PILE_z0, curMapper)


                            Dim lls As New GraphicsPath
                            lls.AddLine(New PointF(CSng(p0infl.X), CSng(p0infl.Y)), New PointF(CSng(p1infl.X), CSng(p1infl.Y)))
                            lls.AddLine(New PointF(CSng(p0outfl.X), CSng(p0outfl.Y)), New PointF(CSng(newatD0.X), CSng(newatD0.Y)))
                            lls.AddLine(New PointF(CSng(newatD1.X), CSng(newatD1.Y)), New PointF(CSng(p1outfl.X), CSng(p1outfl.Y)))
                            lls.AddLine(New PointF(CSng(p1outfl.X), CSng(p1outfl.Y)), New PointF(CSng(p0infl.X), CSng(p0infl.Y)))
                            grph.FillPath(pltcolor, lls)
                            grph.DrawPath(Pens.Black, lls)

                            ' Unlike cases 0 and 2, this case draws its pin for every side that is
                            ' drawn. Its path is returned without CloseFigure.
                            grph.FillEllipse(Brushes.Gray, New RectangleF(CSng(p3scr.X - PinOffBAse), CSng(p3scr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))
                            grph.DrawEllipse(Pens.Black, New RectangleF(CSng(p3scr.X - PinOffBAse), CSng(p3scr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))

                            res.Add(lls)

                        Case 2
                            ' Two pins sit either side of p3, offset along the axis by PinOffset
                            ' divided by a resource double; p3 itself lies beyond the section
                            ' depth by d1 divided by the same double.
                            Dim pinOffset = locComponent.PinOffset
                            Dim d1 = CurrStrut.StartJoint.Width

                            Dim p3God = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), Dflange)
                            Dim p3 = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), Dflange + d1 / BinaryResources.GetDouble(11))
                            Dim p4 = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), Dflange + d1)

                            Dim p3P = p3.themA_deg(ang1N2, pinOffset / BinaryResources.GetDouble(11))
                            Dim p3M = p3.themA_deg(ang1N2, -pinOffset / BinaryResources.GetDouble(11))
                            Dim p3Pscr = getDeepScreenCoord(p3P, PILE_x0, PILE_z0, curMapper)
                            Dim p3Mscr = getDeepScreenCoord(p3M, PILE_x0, PILE_z0, curMapper)

                            ' OutFl runs across the strut from depth Dflange to Dflange plus d1
                            ' and is moved by netthickness times L, and the inner lines are
                            ' stepped back from it by netwithpin and totothickness.
                            Dim OutFl = New slineType(p3God, p4, TextDecoder.Decode("", 60741), TextDecoder.Decode("", 61002)).calcOffset(netthickness * L)
                            Dim InFl = OutFl.calcOffset(-netwithpin * L)
                            Dim InFl2 = OutFl.calcOffset(-totothickness * L)
                            Dim p1flinn = getDeepScreenCoord(InFl2.Vertices(BinaryResources.GetInt(0)), PILE_x0, PILE_z0, curMapper)

                            Dim p0flout = getDeepScreenCoord(InFl.Vertices(BinaryResources.GetInt(1)), PILE_x0, PILE_z0, curMapper)

                            Dim p0fl = getDeepScreenCoord(OutFl.Vertices(BinaryResources.GetInt(1)), PILE_x0, PILE_z0, curMapper)
                            Dim p1fl = getDeepScreenCoord(OutFl.Vertices(BinaryResources.GetInt(0)), PILE_x0, PILE_z0, curMapper)


                            Dim lls As New GraphicsPath
                            lls.AddLine(New PointF(CSng(p0fl.X), CSng(p0fl.Y)), New PointF(CSng(p1fl.X), CSng(p1fl.Y)))
                            lls.AddLine(New PointF(CSng(p1flinn.X), CSng(p1flinn.Y)), New PointF(CSng(p0flout.X), CSng(p0flout.Y)))
                            lls.AddLine(New PointF(CSng(p0flout.X), CSng(p0flout.Y)), New PointF(CSng(p0fl.X), CSng(p0fl.Y)))

                            grph.FillPath(pltcolor, lls)
                            grph.DrawPath(Pens.Black, lls)
                            lls.CloseFigure()
                            res.Add(lls)
                            ' Same pin condition as case 0, applied to both pins.
                            If L = BinaryResources.GetInt(0) Or Join2(i) = -1 Then
                                grph.FillEllipse(Brushes.Gray, New RectangleF(CSng(p3Pscr.X - PinOffBAse), CSng(p3Pscr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))
                                grph.DrawEllipse(Pens.Black, New RectangleF(CSng(p3Pscr.X - PinOffBAse), CSng(p3Pscr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))

                                grph.FillEllipse(Brushes.Gray, New RectangleF(CSng(p3Mscr.X - PinOffBAse), CSng(p3Mscr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))
                                grph.DrawEllipse(Pens.Black, New RectangleF(CSng(p3Mscr.X - PinOffBAse), CSng(p3Mscr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))
                            End If

                        ' The pin splits netwithpin into off7 and off6: Linner 100 with PinOffset
                        ' 30 gives off6 70, so p14 sits at -70·L, p16 at 30·L, p13 at 70·L, and
                        ' p17 at (Louter+70)·L along the axis.
                        Case 4
                            Dim off7 = locComponent.PinOffset
                            Dim off6 = netwithpin - off7


                            Dim p14 = p1.themA_deg(ang1N2, -off6 * L)
                            Dim p16 = p1.themA_deg(ang1N2, off7 * L)
                            Dim p13 = p1.themA_deg(ang1N2, off6 * L)
                            Dim p17 = p1.themA_deg(ang1N2, (netthickness + off6) * L)

                            ' Both the resource-integer angle and the distance are multiplied by
                            ' L, so the cross-strut offsets flip with the side as well as their
                            ' length.
                            Dim p191 = p14.themA_deg(ang1N2 - BinaryResources.GetInt(362) * L, -totothickness * L)
                            Dim p28 = p16.themA_deg(ang1N2 - BinaryResources.GetInt(362) * L, -Dflange * L)
                            Dim p18b = p13.themA_deg(ang1N2 - BinaryResources.GetInt(362) * L, -(Dflange + netthickness) * L)
                            Dim p18a = p13.themA_deg(ang1N2 - BinaryResources.GetInt(362) * L, -totothickness * L)
                            Dim p26 = p17.themA_deg(ang1N2 - BinaryResources.GetInt(362) * L, -Dflange * L)


                            Dim p14scr = getDeepScreenCoord(p14, PILE_x0, PILE_z0, curMapper)
                            Dim p16scr = getDeepScreenCoord(p16, PILE_x0, PILE_z0, curMapper)
                            Dim p28scr = getDeepScreenCoord(p28, PILE_x0, PILE_z0, curMapper)
                            Dim p26Scr = getDeepScreenCoord(p26, PILE_x0, PILE_z0, curMapper)
                            Dim p18bscr = getDeepScreenCoord(p18b, PILE_x0, PILE_z0, curMapper)
                            Dim p18ascr = getDeepScreenCoord(p18a, PILE_x0, PILE_z0, curMapper)
                            Dim p191scr = getDeepScreenCoord(p191, PILE_x0, PILE_z0, curMapper)


                            Dim lls As New GraphicsPath
                            lls.AddLine(New PointF(CSng(p14scr.X), CSng(p14scr.Y)), New PointF(CSng(p191scr.X), CSng(p191scr.Y)))
                            lls.AddLine(New PointF(CSng(p18ascr.X), CSng(p18ascr.Y)), New PointF(CSng(p18bscr.X), CSng(p18bscr.Y)))
                            lls.AddLine(New PointF(CSng(p26Scr.X), CSng(p26Scr.Y)), New PointF(CSng(p28scr.X), CSng(p28scr.Y)))
                            lls.AddLine(New PointF(CSng(p16scr.X), CSng(p16scr.Y)), New PointF(CSng(p14scr.X), CSng(p14scr.Y)))
                            grph.FillPath(pltcolor, lls)
                            grph.DrawPath(Pens.Black, lls)
                            lls.CloseFigure()
                            res.Add(lls)

                            ' The pin sits across the strut at the joint Width and is drawn for
                            ' each side that is drawn.
                            Dim s13 = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), locComponent.Width)
                            Dim s13Scr = getDeepScreenCoord(s13, PILE_x0, PILE_z0, curMapper)
                            grph.FillEllipse(Brushes.Gray, New RectangleF(CSng(s13Scr.X - PinOffBAse), CSng(s13Scr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))
                            grph.DrawEllipse(Pens.Black, New RectangleF(CSng(s13Scr.X - PinOffBAse), CSng(s13Scr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))

                        Case 3
                            ' The plate runs across the strut from p1 for totothickness and is
                            ' moved along the axis by -PinOffset·L; the second edge lies
                            ' netwithpin·L beyond it.
                            Dim pin1 = locComponent.PinOffset
                            Dim p18 = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), locComponent.Width)
                            Dim pin1flange = p1.themA_deg(ang1N2 + BinaryResources.GetDouble(198), totothickness)

                            Dim fl1 = New slineType(p1, pin1flange, TextDecoder.Decode("", 60741), TextDecoder.Decode("", 61002)).calcOffset(-pin1 * L)
                            Dim fl2 = fl1.calcOffset(netwithpin * L)

                            Dim w5 = getDeepScreenCoord(fl1.Vertices(BinaryResources.GetInt(1)), PILE_x0, PILE_z0, curMapper)
                            Dim s15 = getDeepScreenCoord(fl1.Vertices(BinaryResources.GetInt(0)), PILE_x0, PILE_z0, curMapper)
                            Dim s21 = getDeepScreenCoord(fl2.Vertices(BinaryResources.GetInt(1)), PILE_x0, PILE_z0, curMapper)
                            Dim w3 = getDeepScreenCoord(fl2.Vertices(BinaryResources.GetInt(0)), PILE_x0, PILE_z0, curMapper)

                            Dim lls As New GraphicsPath
                            lls.AddLine(New PointF(CSng(w5.X), CSng(w5.Y)), New PointF(CSng(s15.X), CSng(s15.Y)))
                            lls.AddLine(New PointF(CSng(w3.X), CSng(w3.Y)), New PointF(CSng(s21.X), CSng(s21.Y)))
                            lls.AddLine(New PointF(CSng(s21.X), CSng(s21.Y)), New PointF(CSng(w5.X), CSng(w5.Y)))
                            grph.FillPath(pltcolor, lls)
                            grph.DrawPath(Pens.Black, lls)
                            lls.CloseFigure()
                            res.Add(lls)

                            ' The pin sits at the joint Width across the strut and is drawn for
                            ' each side that is drawn.
                            Dim p18Scr = getDeepScreenCoord(p18, PILE_x0, PILE_z0, curMapper)
                            grph.FillEllipse(Brushes.Gray, New RectangleF(CSng(p18Scr.X - PinOffBAse), CSng(p18Scr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))
                            grph.DrawEllipse(Pens.Black, New RectangleF(CSng(p18Scr.X - PinOffBAse), CSng(p18Scr.Y - PinOffBAse), CSng(PinOffBAse * BinaryResources.GetDouble(11)), CSng(PinOffBAse * BinaryResources.GetDouble(11))))

                    End Select

                Next

            Next


            ' Only the plate outlines are returned; pin circles and the critical lines exist only
            ' as pixels on grph.
            Return res

        End Function

    End Class

End Module
