Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Converts the reaction at each waler k-node into a force along the supporting strut or
        ''' anchor, and stores it in that member's support force array for load_case. The arrays
        ''' jnodesConnectedtoWaler, boundaryConnectionCode, startendCode and FyAtKnode are all read
        ''' with the same index ii, so they must be aligned, and FyAtKnode must be at least as long
        ''' as jnodesConnectedtoWaler. When isnewWaler is False the value replaces what was stored.
        ''' When it is True the value is added, so reactions from several walers sharing one member
        ''' accumulate.
        ''' </summary>
        Private Sub PassLoadToSupports(ByRef load_case As Integer, ByRef jnodesConnectedtoWaler As Integer(), ByRef boundaryConnectionCode As Integer(),
                                       ByRef startendCode As Integer(), ByRef kNodeTonWaler As Integer(),
                                       ByRef walerEccentricity As Double(,),
                                       ByRef jnodeToZconnection As Integer(,), ByRef kNodeTojnodeIndex As Integer(,),
                                       ByRef Struts As List(Of StrutHelpers.Strut),
                                       ByRef FyAtKnode As Double(),
                                       ByRef Anchors As List(Of AnchorModule2.Anchor),
                                       ByRef Jobject As CountryLookup.ProjectModel,
                                       Optional isnewWaler As Boolean = False)
            ' A Nothing map means no support is connected, and the method returns without touching
            ' any member.
            If jnodesConnectedtoWaler Is Nothing = False Then
                ' The waler's plan angle is turned by 90 degrees, so each member's plan angle
                ' below is compared with the direction at right angles to the waler.
                Dim horAngle1WholeRadAbs As Double = GetHorizontalAngleRAD(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, False)
                horAngle1WholeRadAbs -= GeometryHelpers.ToRadians(90)

                Dim angleY1 As Double ' tsanta apo allo aksona
                Dim angleZ As Double ' tsanta apo ton apano aksona
                If isnewWaler = False Then

                    ' Code 0 routes the reaction to Struts and code 1 to Anchors. Rows coded 2
                    ' have no support and receive nothing.
                    For ii As Integer = 0 To jnodesConnectedtoWaler.GetUpperBound(0)
                        Select Case boundaryConnectionCode(ii)
                            Case 0 ' pedio twn struts
                                Select Case startendCode(ii)
                                    Case 0 ' start node

                                        ' The True flag asks the strut for its angles at its start
                                        ' end. The end-node branch passes False.
                                        angleZ = Struts(jnodesConnectedtoWaler(ii)).MyAngleZ(Jobject.Nodes, Jobject.Walers, True, Jobject.WallPerimeters, Jobject)

                                        angleY1 = Struts(jnodesConnectedtoWaler(ii)).MyAngle(Jobject.Nodes, Jobject.Walers, True, Jobject.WallPerimeters, Jobject)

                                        ' Dividing the reaction by both cosines turns the
                                        ' component normal to the waler into the full force along
                                        ' the strut. Example: FyAtKnode 100, a plan angle equal to
                                        ' the waler normal (cos 1) and a vertical angle of 60
                                        ' degrees (cos 0.5) give 200. Abs keeps the sign of
                                        ' FyAtKnode whichever way the strut points. A strut close
                                        ' to parallel with the waler, or close to vertical, makes
                                        ' a cosine near 0 and the result very large.
                                        Struts(jnodesConnectedtoWaler(ii)).MySupport.FxST(load_case) =
                                                                    FyAtKnode(ii) /
                                                                    Math.Abs(Math.Cos(angleY1 - horAngle1WholeRadAbs)) /
                                                                    Math.Abs(Math.Cos(angleZ))
                                    Case 1 ' end node
                                        angleZ = Struts(jnodesConnectedtoWaler(ii)).MyAngleZ(Jobject.Nodes, Jobject.Walers, False, Jobject.WallPerimeters, Jobject)

                                        angleY1 = Struts(jnodesConnectedtoWaler(ii)).MyAngle(Jobject.Nodes, Jobject.Walers, False, Jobject.WallPerimeters, Jobject)

                                        ' Same projection as the start branch, written into the
                                        ' end-side array FxEND.
                                        Struts(jnodesConnectedtoWaler(ii)).MySupport.FxEND(load_case) =
                                                                FyAtKnode(ii) /
                                                                Math.Abs(Math.Cos(angleY1 - horAngle1WholeRadAbs)) /
                                                                Math.Abs(Math.Cos(angleZ))
                                End Select

                            Case 1 ' pedio twn anchors
                                Select Case startendCode(ii)
                                    Case 0 ' 0 start node ,  1 end node
                                        ' For anchors only the vertical inclination is divided
                                        ' out, and no plan-angle correction is made. angleZ is
                                        ' held in degrees and converted here, so 30 degrees turns
                                        ' a reaction of 100 into about 115.5.
                                        Anchors(jnodesConnectedtoWaler(ii)).MySupport.FxST(load_case) =
                                          FyAtKnode(ii) /
                                          Math.Abs(Math.Cos(GeometryHelpers.ToRadians(Anchors(jnodesConnectedtoWaler(ii)).angleZ)))
                                    Case 1
                                End Select
                            Case 2 ' pedio twn loadcases POU DEN EXOUN support

                        End Select

                    Next
                Else
                    ' Same dispatch as above, except that each force is added to what the member
                    ' already holds for this load case.
                    For ii As Integer = 0 To jnodesConnectedtoWaler.GetUpperBound(0)
                        Select Case boundaryConnectionCode(ii)
                            Case 0 ' pedio twn struts
                                Select Case startendCode(ii)
                                    Case 0 ' start node

                                        angleZ = Struts(jnodesConnectedtoWaler(ii)).MyAngleZ(Jobject.Nodes, Jobject.Walers, True, Jobject.WallPerimeters, Jobject)

                                        angleY1 = Struts(jnodesConnectedtoWaler(ii)).MyAngle(Jobject.Nodes, Jobject.Walers, True, Jobject.WallPerimeters, Jobject)

                                        ' Accumulates onto the existing value, so a strut serving
                                        ' two walers ends up with the sum of both projected
                                        ' reactions.
                                        Struts(jnodesConnectedtoWaler(ii)).MySupport.FxST(load_case) +=
                                                                    FyAtKnode(ii) /
                                                                    Math.Abs(Math.Cos(angleY1 - horAngle1WholeRadAbs)) /
                                                                    Math.Abs(Math.Cos(angleZ))
                                    Case 1 ' end node
                                        angleZ = Struts(jnodesConnectedtoWaler(ii)).MyAngleZ(Jobject.Nodes, Jobject.Walers, False, Jobject.WallPerimeters, Jobject)

                                        angleY1 = Struts(jnodesConnectedtoWaler(ii)).MyAngle(Jobject.Nodes, Jobject.Walers, False, Jobject.WallPerimeters, Jobject)

                                        Struts(jnodesConnectedtoWaler(ii)).MySupport.FxEND(load_case) +=
                                                                    FyAtKnode(ii) /
                                                                    Math.Abs(Math.Cos(angleY1 - horAngle1WholeRadAbs)) /
                                                                    Math.Abs(Math.Cos(angleZ))
                                End Select

                            Case 1 ' pedio twn anchors
                                Select Case startendCode(ii)
                                    Case 0 ' 0 start node ,  1 end node
                                        ' Anchor counterpart of the accumulation, again with only
                                        ' the vertical angle divided out.
                                        Anchors(jnodesConnectedtoWaler(ii)).MySupport.FxST(load_case) += FyAtKnode(ii) / Math.Abs(Math.Cos(GeometryHelpers.ToRadians(Anchors(jnodesConnectedtoWaler(ii)).angleZ)))
                                    Case 1
                                End Select
                            Case 2 ' pedio twn loadcases POU DEN EXOUN support

                        End Select

                    Next
                End If

            End If

        End Sub

        ''' <summary>
        ''' Variant driven by a list of WalerFixity records instead of parallel arrays. Each record
        ''' gives the support kind (Rank), the end of the member meeting the waler (EndSide), the
        ''' member index and any Children that share the reaction. When isnewWaler is False the
        ''' target slots are first reset to zero, so the second pass effectively replaces them. When
        ''' it is True the shares are added to the existing values.
        ''' </summary>
        Private Sub PassLoadToSupportsNew(ByRef load_case As Integer, ByRef WalerKnodeToSupport As List(Of WalerFixity),
                                   ByRef Struts As List(Of StrutHelpers.Strut),
                                   ByRef FyAtKnodes As Double(), ByRef Anchors As List(Of AnchorModule2.Anchor),
                                   ByRef Jobject As CountryLookup.ProjectModel,
                                   Optional isnewWaler As Boolean = False)
            ' A Nothing or empty list returns without changes, and FyAtKnodes is then never read.
            If WalerKnodeToSupport Is Nothing = False AndAlso WalerKnodeToSupport.Count <> 0 Then

                Dim horAngle1WholeRadAbs As Double = GetHorizontalAngleRAD(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, False)
                horAngle1WholeRadAbs -= GeometryHelpers.ToRadians(90)

                Dim angleY1 As Double ' tsanta apo allo aksona
                Dim angleZ As Double ' tsanta apo ton apano aksona
                If isnewWaler = False Then
                    ' The loop bound comes from FyAtKnodes. The list must therefore hold at least
                    ' as many records as there are reactions, or indexing WalerKnodeToSupport(ii)
                    ' throws.
                    For ii As Integer = 0 To FyAtKnodes.GetUpperBound(0)
                        Dim thisStruct As WalerFixity = WalerKnodeToSupport(ii)
                        Select Case thisStruct.Rank
                            Case 0 ' pedio twn struts
                                Select Case thisStruct.EndSide
                                    Case 0 ' start node
                                        ' Only the slot for this load_case is cleared, and other
                                        ' load cases keep their values. The reset touches each
                                        ' record's MemberIndex.
                                        Struts(thisStruct.MemberIndex).MySupport.FxST(load_case) = 0
                                    Case 1 ' end node
                                        Struts(thisStruct.MemberIndex).MySupport.FxEND(load_case) = 0
                                End Select

                            Case 1 ' pedio twn anchors
                                Select Case thisStruct.EndSide
                                    Case 0 ' 0 start node ,  1 end node
                                        Anchors(thisStruct.MemberIndex).MySupport.FxST(load_case) = 0
                                    Case 1
                                End Select
                            Case 2 ' pedio twn loadcases POU DEN EXOUN support

                        End Select
                    Next
                End If
                ' Second pass: distributes each reaction over the members listed in its record.
                For ii As Integer = 0 To FyAtKnodes.GetUpperBound(0)
                    Dim thisStruct As WalerFixity = WalerKnodeToSupport(ii)

                    ' The reaction is split equally between the member and its children. Example:
                    ' FyAtKnodes(ii) = 90 with two children gives leftrightnodes 3 and a share of
                    ' 30 for each member.
                    Dim leftrightnodes As Integer = 1 + thisStruct.Children.Count
                    Dim nodeShare As Double = FyAtKnodes(ii) / leftrightnodes

                    ' The parent member comes first, then the children. Children are handled with
                    ' the parent's Rank and EndSide, so they are looked up in the same list and
                    ' loaded at the same end.
                    Dim alsoconsidernodes As New List(Of Integer)
                    alsoconsidernodes.Add(thisStruct.MemberIndex)
                    If thisStruct.Children.Count > 0 Then
                        alsoconsidernodes.AddRange(thisStruct.Children)
                    End If
                    For Each item In alsoconsidernodes

                        Select Case thisStruct.Rank
                            Case 0 ' pedio twn struts
                                Select Case thisStruct.EndSide
                                    Case 0 ' start node

                                        ' Each share gets the same projection as in
                                        ' PassLoadToSupports: divided by the plan and vertical
                                        ' cosines of the member it lands on.
                                        angleZ = Struts(item).MyAngleZ(Jobject.Nodes, Jobject.Walers, True, Jobject.WallPerimeters, Jobject)

                                        angleY1 = Struts(item).MyAngle(Jobject.Nodes, Jobject.Walers, True, Jobject.WallPerimeters, Jobject)

                                        Struts(item).MySupport.FxST(load_case) +=
                                                                    nodeShare /
                                                                    Math.Abs(Math.Cos(angleY1 - horAngle1WholeRadAbs)) /
                                                                    Math.Abs(Math.Cos(angleZ))
                                    Case 1 ' end node
                                        angleZ = Struts(item).MyAngleZ(Jobject.Nodes, Jobject.Walers, False, Jobject.WallPerimeters, Jobject)
                                        angleY1 = Struts(item).MyAngle(Jobject.Nodes, Jobject.Walers, False, Jobject.WallPerimeters, Jobject)
                                        ' End-side counterpart, using the strut's angles at its
                                        ' end (False flag).
                                        Struts(item).MySupport.FxEND(load_case) +=
                                                                    nodeShare /
                                                                    Math.Abs(Math.Cos(angleY1 - horAngle1WholeRadAbs)) /
                                                                    Math.Abs(Math.Cos(angleZ))
                                End Select

                            Case 1 ' pedio twn anchors
                                Select Case thisStruct.EndSide
                                    Case 0 ' 0 start node ,  1 end node
                                        ' Anchor shares are divided only by the cosine of the
                                        ' anchor's vertical angle, which is given in degrees.
                                        Anchors(item).MySupport.FxST(load_case) += nodeShare / Math.Abs(Math.Cos(GeometryHelpers.ToRadians(Anchors(item).angleZ)))
                                    Case 1
                                End Select
                            Case 2 ' pedio twn loadcases POU DEN EXOUN support

                        End Select
                    Next

                Next

            End If

        End Sub

        ''' <summary>
        ''' Adds to this waler's axial-force diagram the part of each connected strut's axial force
        ''' that acts along the waler. PositionStrutArrays fills Xarray (positions along the waler),
        ''' SupportType, StartEndCode and SupportIndex as parallel arrays. Each position is mapped
        ''' to a face index with Find_iAtX, and the projected force is passed to
        ''' AddForceToAxialFromJnode. Rows that are not struts add zero.
        ''' </summary>
        Public Sub PassAxialLoadFromStruts(ByRef load_case As Integer, ByRef Struts As List(Of StrutHelpers.Strut), ByRef armid As Integer, ByRef Jobject As CountryLookup.ProjectModel, isnewWaler As Boolean)
            Dim Xarray() As Double
            Dim SupportIndex() As Integer
            Dim StartEndCode(), SupportType() As Integer
            PositionStrutArrays(Jobject.Struts, load_case, Xarray, SupportType, StartEndCode, armid,
                                SupportIndex, Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters,
                                Jobject.Walers, isnewWaler)

            ' If no positions come back, nothing is added.
            If Xarray Is Nothing = False Then

                Dim horAngle1WholeRadAbs As Double = GetHorizontalAngleRAD(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, False)
                horAngle1WholeRadAbs -= GeometryHelpers.ToRadians(90)

                ' WalerIndex and AxialAtNode are sized from SupportIndex, so every array returned
                ' above must be at least that long.
                Dim WalerIndex(SupportIndex.GetUpperBound(0)) As Integer
                ' The waler segment's azimuth is turned by 180 degrees (270 - 90) before it is
                ' compared with each strut's vertical angle.
                Dim WalerAngleZ As Double = WaleSegment_AzAngle(Jobject.DesignLoads, Jobject.DesignSections, Jobject.WallPerimeters) - GeometryHelpers.ToRadians(270 - 90)

                Dim AxialAtNode(SupportIndex.GetUpperBound(0)) As Double

                For ii = 0 To SupportIndex.GetUpperBound(0)
                    Dim angleZ As Double ' tsanta apo ton apano aksona
                    ' Defaulting to the waler normal makes the sine factor below Sin(0) = 0 for
                    ' rows without a strut, on top of FxComponent already being 0.
                    AxialAtNode(ii) = horAngle1WholeRadAbs

                    Dim FxComponent As Double
                    FxComponent = 0
                    ' Face index of this support's position along the waler, used as the point
                    ' where the force enters.
                    WalerIndex(ii) = Find_iAtX(Xarray(ii))
                    Select Case SupportType(ii)
                        Case 0 ' pedio twn struts
                            Select Case StartEndCode(ii)
                                Case 0 ' start node
                                    angleZ = Struts(SupportIndex(ii)).MyAngleZ(Jobject.Nodes, Jobject.Walers, True, Jobject.WallPerimeters, Jobject)
                                    ' AxialAtNode holds the strut's plan angle here, not a force.
                                    ' It only feeds the sine factor below.
                                    AxialAtNode(ii) = Struts(SupportIndex(ii)).MyAngle(Jobject.Nodes, Jobject.Walers, True, Jobject.WallPerimeters, Jobject)
                                Case 1 ' end node
                                    angleZ = Struts(SupportIndex(ii)).MyAngleZ(Jobject.Nodes, Jobject.Walers, False, Jobject.WallPerimeters, Jobject)
                                    AxialAtNode(ii) = Struts(SupportIndex(ii)).MyAngle(Jobject.Nodes, Jobject.Walers, False, Jobject.WallPerimeters, Jobject)
                            End Select
                            ' Clamps the load case to the last stage the strut stores, so later
                            ' load cases reuse its final axial force. Example: load_case 5 with an
                            ' IsActive upper bound of 3 reads AxialForces(3).
                            Dim startrange As Integer = Math.Min(load_case, Struts(SupportIndex(ii)).IsActive.GetUpperBound(0))
                            FxComponent = Struts(SupportIndex(ii)).MySupport.AxialForces(startrange)
                            ' Keeps the part of the axial force lying in the waler segment's
                            ' vertical plane. Equal angles pass the full value, and angles 90
                            ' degrees apart pass zero.
                            FxComponent *= Math.Abs(Math.Cos(WalerAngleZ - angleZ))
                            ' With FrictionReductionMode 1, only a friction share is passed on.
                            ' deltaInterface is in degrees, so 30 gives a factor of tan 30° ≈
                            ' 0.577.
                            If Me.FrictionReductionMode = 1 Then FxComponent *= Math.Tan(Me.deltaInterface * Math.PI / 180)

                        Case 1 ' pedio twn anchors

                        Case 2 ' pedio twn loadcases POU DEN EXOUN support

                    End Select

                    ' Projects the force onto the waler axis. A strut along the waler normal gives
                    ' Sin(0) = 0, while one turned 90 degrees from it passes the full force. The
                    ' sign follows the side it leans to.
                    FxComponent *= Math.Sin(horAngle1WholeRadAbs - AxialAtNode(ii))

                    ' Called for every row, including the zero-force ones.
                    AddForceToAxialFromJnode(load_case, WalerIndex(ii), FxComponent)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Anchor counterpart of PassAxialLoadFromStruts. Positions come from PositionAnchorArrays,
        ''' each anchor's plan angle comes from its MyAngle, and its vertical angle angleZ is
        ''' converted from degrees. Rows that are not anchors add zero.
        ''' </summary>
        Public Sub PassAxialLoadFromAnchors(ByRef load_case As Integer, ByRef Anchors As List(Of AnchorModule2.Anchor), ByRef armid As Integer, ByRef Jobject As CountryLookup.ProjectModel, isnewWaler As Boolean)
            Dim Xarray() As Double
            Dim SupportIndex() As Integer
            Dim StartEndCode(), SupportType() As Integer
            ' The last entry of Results.SpanLength is passed on as the border pile point, so
            ' Results must already be filled before this method runs.
            Dim BorderPilePoint As Double = Me.Results.SpanLength(Me.Results.SpanLength.GetUpperBound(0))
            PositionAnchorArrays(Anchors, load_case, Xarray, SupportType, StartEndCode, armid,
                                SupportIndex, BorderPilePoint, Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, Jobject.Walers, isnewWaler)
            If Xarray Is Nothing = False Then
                Dim horAngle1WholeRadAbs As Double = GetHorizontalAngleRAD(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, False)
                horAngle1WholeRadAbs -= GeometryHelpers.ToRadians(90)
                Dim WalerAngleZ As Double = WaleSegment_AzAngle(Jobject.DesignLoads, Jobject.DesignSections, Jobject.WallPerimeters) - GeometryHelpers.ToRadians(270 - 90)
                Dim AxialAtNode(SupportIndex.GetUpperBound(0)) As Double
                Dim WalerIndex(SupportIndex.GetUpperBound(0)) As Integer

                For ii = 0 To SupportIndex.GetUpperBound(0)
                    ' Same default as for struts: the sine factor is zero unless an anchor sets
                    ' its own plan angle.
                    AxialAtNode(ii) = horAngle1WholeRadAbs
                    Dim FxComponent As Double
                    FxComponent = 0
                    WalerIndex(ii) = Find_iAtX(Xarray(ii))

                    Select Case SupportType(ii)
                        Case 0 ' pedio twn struts
                        Case 1 ' pedio twn anchors
                            Select Case StartEndCode(ii)
                                Case 0 ' start node
                                    AxialAtNode(ii) = Anchors(SupportIndex(ii)).MyAngle(Jobject.Nodes, Jobject.Walers, True)
                                Case 1 ' end node
                                    AxialAtNode(ii) = Anchors(SupportIndex(ii)).MyAngle(Jobject.Nodes, Jobject.Walers, False)
                            End Select
                            Dim startrange As Integer = Math.Min(load_case, Anchors(SupportIndex(ii)).IsActive.GetUpperBound(0))
                            FxComponent = Anchors(SupportIndex(ii)).MySupport.AxialForces(startrange)
                            ' Anchor angleZ is in degrees, unlike the strut angles, which come
                            ' back from MyAngleZ already in radians.
                            FxComponent *= Math.Abs(Math.Cos(WalerAngleZ - GeometryHelpers.ToRadians(Anchors(SupportIndex(ii)).angleZ)))
                            ' Same friction reduction as for struts, applied after the
                            ' vertical-plane projection.
                            If Me.FrictionReductionMode = 1 Then FxComponent *= Math.Tan(Me.deltaInterface * Math.PI / 180)
                        Case 2 ' pedio twn loadcases POU DEN EXOUN support
                    End Select
                    FxComponent *= Math.Sin(horAngle1WholeRadAbs - AxialAtNode(ii))
                    AddForceToAxialFromJnode(load_case, WalerIndex(ii), FxComponent)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Transfers shear from the walers attached at this waler's two ends into this waler's
        ''' axial force. The start neighbour's shear becomes an axial force added at face 0. For the
        ''' end neighbour, PJ at the last face is set directly to PI minus that force.
        ''' </summary>
        Public Sub PassAxialLoadFromConnectedWalers(ByRef load_case As Integer, ByRef Walers As List(Of Waler), ByRef armid As Integer, ByRef Jobject As CountryLookup.ProjectModel)
            ' Unlike the strut and anchor methods, this angle is used without the 90-degree turn.
            Dim horAngle1WholeRadAbs As Double = GetHorizontalAngleRAD(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, False)

            Dim AxialAtNode As Double, WalerHorAngle As Double
            Dim wi As Integer
            Dim fvaluebase, Lstr As Double
            Dim arun, endfacei, xbar As Integer
            ' The comparisons chain left to right: (StartWalerIndex < 0) = False means an index of
            ' 0 or more, and (StartWalerIndex = armid) = False excludes armid. And evaluates both
            ' sides.
            If StartWalerIndex < 0 = False And StartWalerIndex = armid = False Then
                wi = StartWalerIndex
                ' Clamps the load case to the neighbour's last stored stage before its results are
                ' read.
                arun = Math.Min(load_case, Walers(wi).IsActive.GetUpperBound(0))

                WalerHorAngle = Walers(wi).GetHorizontalAngleRAD(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, False)
                WalerHorAngle += GeometryHelpers.ToRadians(15)
                ' If both walers start at the same node, the neighbour meets this waler with its
                ' first face, so VJ(0) is read. Otherwise its last face VI(endfacei) is read.
                If StartNodeId() = Walers(wi).StartNodeId() Then
                    fvaluebase = Walers(wi).Results.RES(arun).VJ(0)
                Else
                    endfacei = Walers(wi).Results.CoordX.GetUpperBound(0)
                    fvaluebase = Walers(wi).Results.RES(arun).VI(endfacei)
                End If
                ' When the neighbour has a start fix point and itself connects to a waler there,
                ' the shear is instead taken as the jump across that point: VI just after the face
                ' found by Find_iAtX minus VJ at it.
                If Walers(wi).StartFixPointType > 0 And Walers(wi).StartWalerIndex < 0 = False Then
                    Lstr = Walers(wi).ReturnCornerPointPinDistanceFromStart(Walers(wi).StartFixPointType, Jobject)
                    xbar = Walers(wi).Find_iAtX(Lstr)
                    fvaluebase = Walers(wi).Results.RES(arun).VI(xbar + 1) - Walers(wi).Results.RES(arun).VJ(xbar)
                End If
                ' Abs makes the force non-negative whatever the sign of the shear. Example: a
                ' shear of -50 with a cosine of 0.5 between the two angles gives 25.
                AxialAtNode = Math.Abs(fvaluebase * Math.Cos(horAngle1WholeRadAbs - WalerHorAngle))
                ' Enters at face 0, the start of this waler.
                AddForceToAxialFromJnode(load_case, 0, AxialAtNode)
            End If

            If EndWalerIndex < 0 = False And EndWalerIndex = armid = False Then
                wi = EndWalerIndex
                arun = Math.Min(load_case, Walers(wi).IsActive.GetUpperBound(0))

                WalerHorAngle = Walers(wi).GetHorizontalAngleRAD(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, False)
                WalerHorAngle += GeometryHelpers.ToRadians(15)
                ' The same start-node comparison decides which end face of the end neighbour is
                ' read.
                If StartNodeId() = Walers(wi).StartNodeId() Then
                    fvaluebase = Walers(wi).Results.RES(arun).VJ(0)
                Else
                    endfacei = Walers(wi).Results.CoordX.GetUpperBound(0)
                    fvaluebase = Walers(wi).Results.RES(arun).VI(endfacei)
                End If
                ' At an end fix point the jump is taken the other way round: VJ after the face
                ' minus VI at it.
                If Walers(wi).EndFixPointType > 0 And Walers(wi).EndWalerIndex < 0 = False Then
                    Lstr = Walers(wi).ReturnCornerPointPinDistanceEndFromStart(Walers(wi).EndFixPointType, Walers(wi), Jobject, False)
                    xbar = Walers(wi).Find_iAtX(Lstr)
                    fvaluebase = Walers(wi).Results.RES(arun).VJ(xbar + 1) - Walers(wi).Results.RES(arun).VI(xbar)
                End If
                AxialAtNode = Math.Abs(fvaluebase * Math.Cos(horAngle1WholeRadAbs - WalerHorAngle))
                endfacei = Me.Results.CoordX.GetUpperBound(0)
                ' Written directly rather than through AddForceToAxialFromJnode. PJ at the last
                ' face becomes PI there minus the force, replacing any earlier PJ value.
                Me.Results.RES(load_case).PJ(endfacei) = Me.Results.RES(load_case).PI(endfacei) - AxialAtNode
            End If

        End Sub

        ''' <summary>
        ''' Version of PassAxialLoadFromConnectedWalers that also loads extension walers. Neighbour
        ''' and extension loads are delegated to AddAxialWalerLoadBaseStart and
        ''' AddAxialWalerLoadBaseEND with a face index, and a waler found both as neighbour and as
        ''' extension is loaded only once.
        ''' </summary>
        Public Sub PassAxialLoadFromConnectedWalersWithExtension(ByRef load_case As Integer, ByRef Walers As List(Of Waler), ByRef armid As Integer, ByRef Jobject As CountryLookup.ProjectModel)
            Dim index As Integer
            Dim Lend As Double
            Dim i As Integer
            Dim horAngle1WholeRadAbs As Double = GetHorizontalAngleRAD(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, False)
            ' Three node lists of this waler come from GetStartEndNodes with different flags. Only
            ' globalsp(0), globalNOESP(0) and the list counts are used.
            Dim globalsp = GetStartEndNodes(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, Walers, False)
            Dim globalNOESP = GetStartEndNodes(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, Walers, True)
            Dim globalsp2 = GetStartEndNodes(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, Walers, True, True, Jobject)
            ' -1 stands for no extension waler found.
            Dim rind1 As Integer = -1
            Dim rind2 As Integer = -1
            If HasExtensionStart(Walers) = True Then
                If globalsp2.Count > 1 Then
                    ' The plan distance between the first nodes of the two lists is turned into a
                    ' face index i.
                    Lend = GeometryHelpers.Node_DistancePlan(globalsp(0), globalNOESP(0))
                    ' i stays 0 when no start extension is found, because Integer locals default
                    ' to 0. Later calls then use face 0.
                    i = Find_iAtX(Lend)
                    rind1 = GetStartWalerIndex(Walers, True)
                End If

            End If
            ' The start neighbour is loaded unless it is armid or is the same waler as rind1,
            ' which is loaded below.
            If StartWalerIndex < 0 = False And StartWalerIndex = armid = False And rind1 = StartWalerIndex = False Then
                index = StartWalerIndex
                Call AddAxialWalerLoadBaseStart(load_case, Jobject, Walers, Walers(index), horAngle1WholeRadAbs, i, True)
            End If
            If rind1 < 0 = False And rind1 = StartWalerIndex = False Then
                Dim extensionWaler As Waler = Walers(rind1)
                ' The extension waler at the start always loads face 0.
                Call AddAxialWalerLoadBaseStart(load_case, Jobject, Walers, extensionWaler, horAngle1WholeRadAbs, 0, True)
            End If

            ' rind2 is only looked up further down, so here it is still -1, and with EndWalerIndex
            ' >= 0 the last clause always holds.
            If EndWalerIndex < 0 = False And EndWalerIndex = armid = False And rind2 = EndWalerIndex = False Then
                index = EndWalerIndex
                ' Uses the face index i from the start-extension search, or 0.
                Call AddAxialWalerLoadBaseEND(load_case, Jobject, Walers, Walers(index), horAngle1WholeRadAbs, i, True)
            End If
            If HasExtensionEnd(Walers) = True Then
                If globalNOESP.Count > 1 Then
                    ' Unlike the start side, this lookup depends on the count of globalNOESP
                    ' rather than globalsp2.
                    rind2 = GetEndWalerIndex(Walers, True)
                End If

            End If
            If rind2 < 0 = False And rind2 = EndWalerIndex = False Then
                Dim extensionWaler As Waler = Walers(rind2)
                ' The final False argument sets this extension call apart from the direct
                ' end-neighbour call above.
                Call AddAxialWalerLoadBaseEND(load_case, Jobject, Walers, extensionWaler, horAngle1WholeRadAbs, i, False)
            End If

        End Sub

        ''' <summary>
        ''' Adds axial force from active walers whose start or end neighbour is armid and which meet
        ''' this waler part-way along it. Walers already treated as end or extension neighbours are
        ''' skipped. The joint's plan distance from this waler's first node is located on
        ''' Results.SpanLength, and the other waler's end shear, projected onto this waler, is added
        ''' there.
        ''' </summary>
        Public Sub PassAxialLoadFromIntermediateWalersNotAssociatedWithRealAndExtendedEnds(ByRef load_case As Integer, ByRef Walers As List(Of Waler), ByRef armid As Integer, ByRef Jobject As CountryLookup.ProjectModel)
            Dim Newsupportindex As New List(Of Integer)
            If StartWalerIndex >= 0 Then Newsupportindex.Add(StartWalerIndex)
            If EndWalerIndex >= 0 Then Newsupportindex.Add(EndWalerIndex)
            If HasExtensionStart(Walers) = True Then Newsupportindex.Add(GetStartWalerIndex(Walers, True))
            If HasExtensionEnd(Walers) = True Then Newsupportindex.Add(GetEndWalerIndex(Walers, True))
            ' Duplicates are removed, because an index can be both a neighbour and an extension
            ' waler. Only membership is checked later.
            GeometryHelpers.ListRemoveDuplicates(Newsupportindex)
            Dim sn = GetStartEndNodes(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, Walers, True)
            For i = 0 To Walers.Count - 1
                ' Skips armid itself and any waler inactive in this load case.
                If i <> armid AndAlso Walers(i).IsActiveGeneral(load_case) = True Then
                    Dim walersI = Walers(i).GetStartWalerIndex(Walers, True)
                    Dim walersiE = Walers(i).GetEndWalerIndex(Walers, True)
                    If walersI = armid Then
                        If Newsupportindex.Contains(i) = False Then
                            Dim sn2 = Walers(i).GetStartEndNodes(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, Walers, True, True, Jobject)
                            ' The distance from this waler's first node to the other waler's first
                            ' node gives the span position of the joint.
                            Dim Lend = GeometryHelpers.Node_DistancePlan(sn(0), sn2(0))
                            Dim il = Find_iAtL(Lend, Results.SpanLength)
                            ' A position index of 0 or less adds nothing here, and the end-side
                            ' check below still runs.
                            If il > 0 Then
                                Dim angle1 = GeometryHelpers.FindAnglefromX(sn(0), sn(1))
                                ' The other waler's direction is taken from its first to its
                                ' second node and shifted by 15 degrees, as in the end-neighbour
                                ' methods.
                                Dim angle2 = GeometryHelpers.FindAnglefromX(sn2(0), sn2(1)) - GeometryHelpers.ToRadians(15)
                                Dim index = Walers(i).Results.RES.GetUpperBound(0)
                                ' Clamps the load case to the last result set the other waler
                                ' holds.
                                index = Math.Min(index, load_case)
                                ' Shear at the other waler's first face, projected onto this
                                ' waler. There is no Abs here, so the sign is kept.
                                Dim fval = Walers(i).Results.RES(index).VJ(0) * Math.Cos(angle1 - angle2)
                                AddForceToAxialFromJnode(load_case, il, fval)
                                ' A waler already handled at its start is not also checked at its
                                ' end.
                                Continue For
                            End If
                        End If
                    End If
                    If walersiE = armid Then
                        If Newsupportindex.Contains(i) = False Then
                            Dim sn2 = Walers(i).GetStartEndNodes(Jobject.Nodes, Jobject.Connectors, Jobject.WallPerimeters, Walers, True, True, Jobject)
                            ' For an end connection, the other waler's second node is the joint.
                            Dim Lend = GeometryHelpers.Node_DistancePlan(sn(0), sn2(1))
                            Dim il = Find_iAtL(Lend, Results.SpanLength)
                            If il > 0 Then
                                Dim angle1 = GeometryHelpers.FindAnglefromX(sn(0), sn(1))
                                ' Direction is taken from the second node to the first, so it
                                ' points away from the joint as in the start case.
                                Dim angle2 = GeometryHelpers.FindAnglefromX(sn2(1), sn2(0)) - GeometryHelpers.ToRadians(15)
                                Dim index = Walers(i).Results.RES.GetUpperBound(0)
                                index = Math.Min(index, load_case)
                                Dim index2 = Walers(i).Results.RES(index).VI.GetUpperBound(0)
                                ' Reads the other waler's last VI value, the shear at its face at
                                ' the joint.
                                Dim fval = Walers(i).Results.RES(index).VI(index2) * Math.Cos(angle1 - angle2)
                                AddForceToAxialFromJnode(load_case, il, fval)
                            End If
                        End If
                    End If
                End If

            Next

        End Sub

    End Class

End Module
