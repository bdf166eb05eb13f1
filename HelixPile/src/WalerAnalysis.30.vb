Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Adds point loads to the section with the start and end loads from adjacent walls
        ''' </summary>
        ''' <param name="iSection"></param>
        ''' <param name="pileLocations"></param>
        ''' <param name="desWallPerimeters"></param>
        ''' <param name="desNodes"></param>
        ''' <param name="pileKeepOutLocations"></param>
        ''' <returns></returns>
        Public Function PlacePilePointLoadsWithAdjacentWalls(ByRef iSection As Integer,
                                                             ByRef pileLocations As List(Of Double),
                                                             ByRef desWallPerimeters As List(Of WallModel.WallPerimeter),
                                                             ByRef desNodes As List(Of NodeTools.Node),
                                                             ByRef pileKeepOutLocations As List(Of GeometryHelpers.NodeWithLayers)) As List(Of Double)
            PlacePilePointLoadsWithAdjacentWalls = New List(Of Double)
            Dim PL As Double
            'Generate the load position list
            PlacePilePointLoadsWithAdjacentWalls = PlacePilePointLoadsBase(iSection, pileLocations)
            'Add up the end point loads from adjacent wall perimeters
            If Me.StartWalerIndex = BinaryResources.GetInt(175) And PlacePilePointLoadsWithAdjacentWalls.Count > 0 Then
                PL = CalculateLineLoadDueToAdjWallSegmentsPointLoad(iSection, Me.StartNodeId(), desWallPerimeters, desNodes, pileKeepOutLocations, 0)
                PlacePilePointLoadsWithAdjacentWalls.Item(0) += PL
            End If
            If Me.EndWalerIndex = BinaryResources.GetInt(175) And PlacePilePointLoadsWithAdjacentWalls.Count > 0 Then
                ' Indexing by the last load in the result, which may hold fewer loads than
                ' there are locations when some fell outside the span.
                Dim iLastPos As Integer = PlacePilePointLoadsWithAdjacentWalls.Count - 1
                PL = CalculateLineLoadDueToAdjWallSegmentsPointLoad(iSection,
                                                                    Me.EndNodeId(),
                                                                    desWallPerimeters,
                                                                    desNodes,
                                                                    pileKeepOutLocations,
                                                                    iLastPos)
                PlacePilePointLoadsWithAdjacentWalls.Item(iLastPos) += PL
            End If
        End Function
        ''' <summary>
        ''' Adds point loads to the section with the start and end loads from adjacent walls
        ''' </summary>
        ''' <param name="iSection"></param>
        ''' <param name="pileLocations"></param>
        ''' <param name="desWallPerimeters"></param>
        ''' <param name="desNodes"></param>
        ''' <param name="pileKeepOutLocations"></param>
        ''' <returns></returns>
        Public Function PlacePilePointLoadsWithAdjacentWallsForBracingLine(ByRef iSection As Integer,
                                                             ByRef pileLocations As List(Of Double),
                                                             ByRef desWallPerimeters As List(Of WallModel.WallPerimeter),
                                                             ByRef desNodes As List(Of NodeTools.Node),
                                                             ByRef pileKeepOutLocations As List(Of GeometryHelpers.NodeWithLayers)) As List(Of Double)
            ' The steps match PlacePilePointLoadsWithAdjacentWalls line for line.
            PlacePilePointLoadsWithAdjacentWallsForBracingLine = New List(Of Double)
            Dim PL As Double
            'Generate the load position list
            PlacePilePointLoadsWithAdjacentWallsForBracingLine = PlacePilePointLoadsBase(iSection, pileLocations)
            'Add up the end point loads from adjacent wall perimeters
            If Me.StartWalerIndex = BinaryResources.GetInt(175) And PlacePilePointLoadsWithAdjacentWallsForBracingLine.Count > 0 Then
                PL = CalculateLineLoadDueToAdjWallSegmentsPointLoad(iSection, Me.StartNodeId(), desWallPerimeters, desNodes, pileKeepOutLocations, 0)
                PlacePilePointLoadsWithAdjacentWallsForBracingLine.Item(0) += PL
            End If
            If Me.EndWalerIndex = BinaryResources.GetInt(175) And PlacePilePointLoadsWithAdjacentWallsForBracingLine.Count > 0 Then
                Dim iLastPos As Integer = PlacePilePointLoadsWithAdjacentWallsForBracingLine.Count - 1
                PL = CalculateLineLoadDueToAdjWallSegmentsPointLoad(iSection,
                                                                    Me.EndNodeId(),
                                                                    desWallPerimeters,
                                                                    desNodes,
                                                                    pileKeepOutLocations,
                                                                    iLastPos)
                PlacePilePointLoadsWithAdjacentWallsForBracingLine.Item(iLastPos) += PL
            End If
        End Function
        ''' <summary>
        ''' Places base displacement point loads in the section 
        ''' </summary>
        ''' <param name="iSection"></param>
        ''' <param name="pileLocations"></param>
        ''' <returns></returns>
        Public Function PlacePilePointLoadsBase(ByRef iSection As Integer,
                                                ByRef pileLocations As List(Of Double)) As List(Of Double)
            PlacePilePointLoadsBase = New List(Of Double)
            Dim LO_Pos As Double
            ' An empty location list returns Nothing, not an empty list.
            If pileLocations.Count = 0 Then
                Return Nothing
            End If
            Dim iSecPosStart As Integer = 0
            Dim iSecPosEnd As Integer = Me.Results.SpanLength.GetUpperBound(0) 'This position will be used
            Dim iLastLoc As Integer = pileLocations.Count - 1
            Dim iLO_Pos As Integer
            Dim SectionLength As Double = Me.Results.SpanLength(iSecPosEnd)
            Dim iPos As Integer
            ' Each location except the last gets the load from iSecPosStart up to the midpoint to
            ' the next location. A location whose station index is negative or past iSecPosEnd is
            ' skipped without moving iSecPosStart. Its tributary length then goes to the next
            ' accepted load, and the list gets no entry for it.
            For i As Integer = 0 To iLastLoc - 1
                iLO_Pos = Find_iAtX(pileLocations(i))
                If iLO_Pos >= 0 And iLO_Pos <= iSecPosEnd Then
                    'The tributary length ends halfway to the next location
                    LO_Pos = Math.Min(0.5 * (pileLocations(i) + pileLocations(i + 1)), SectionLength)
                    iPos = Find_iAtX(LO_Pos)
                    LO_Pos = IntegrateWalerLineLoad(iSecPosStart, iPos, iSection)
                    PlacePilePointLoadsBase.Add(LO_Pos)
                    iSecPosStart = iPos
                End If
            Next
            'Place the final point load
            iPos = iLastLoc
            iLO_Pos = Find_iAtX(pileLocations(iPos))
            If iLO_Pos >= 0 And iLO_Pos <= iSecPosEnd Then
                'Place the load from the last product locations to the end of the section
                LO_Pos = IntegrateWalerLineLoad(iSecPosStart, iSecPosEnd, iSection)
                PlacePilePointLoadsBase.Add(LO_Pos)
            End If
        End Function
        ''' <summary>
        ''' Places base displacement point loads in the section 
        ''' </summary>
        ''' <param name="iSection"></param>
        ''' <param name="pileLocations"></param>
        ''' <param name="iStartLoad"></param>
        ''' <param name="iEndLoad"></param>
        ''' <returns></returns>
        Public Function PlacePilePointLoadsBaseWithLimits(ByRef iSection As Integer,
                                                ByRef pileLocations As List(Of Double),
                                                ByRef iStartLoad As Integer,
                                                ByRef iEndLoad As Integer) As List(Of Double)
            PlacePilePointLoadsBaseWithLimits = New List(Of Double)
            Dim LO_Pos As Double
            If pileLocations.Count = 0 Then
                Return Nothing
            End If
            Dim iSecPosStart As Integer = iStartLoad
            ' The end index is clamped to the last station. SectionLength is the position of that
            ' clamped end, so no midpoint reaches past the limit.
            Dim iSecPosEnd As Integer = Math.Min(iEndLoad, Me.Results.SpanLength.GetUpperBound(0)) 'This position will be used
            Dim iLastLoc As Integer = pileLocations.Count - 1
            Dim iLO_Pos As Integer
            Dim SectionLength As Double = Me.Results.SpanLength(iSecPosEnd)
            Dim iPos As Integer
            For i As Integer = 0 To iLastLoc - 1
                iLO_Pos = Find_iAtX(pileLocations(i))
                If iLO_Pos >= 0 And iLO_Pos <= iSecPosEnd Then
                    'The tributary length ends halfway to the next location
                    LO_Pos = Math.Min(0.5 * (pileLocations(i) + pileLocations(i + 1)), SectionLength)
                    iPos = Find_iAtX(LO_Pos)
                    LO_Pos = IntegrateWalerLineLoad(iSecPosStart, iPos, iSection)
                    PlacePilePointLoadsBaseWithLimits.Add(LO_Pos)
                    iSecPosStart = iPos
                End If
            Next
            'Place the final point load
            iPos = iLastLoc
            iLO_Pos = Find_iAtX(pileLocations(iPos))
            If iLO_Pos >= 0 And iLO_Pos <= iSecPosEnd Then
                'Place the load from the last product locations to the end of the section
                LO_Pos = IntegrateWalerLineLoad(iSecPosStart, iSecPosEnd, iSection)
                PlacePilePointLoadsBaseWithLimits.Add(LO_Pos)
            End If
        End Function
        ''' <summary>
        ''' Calculates the line load on a wall face of a wall perimeter due to all adjacent connected walls
        ''' </summary>
        ''' <param name="iSection">Current section index</param>
        ''' <param name="xPos">Position index used to find the connected wall segments</param>
        ''' <returns></returns>
        ''' <remarks>Called by: sub CalculateLoads</remarks>
        Private Function CalculateLineLoadDueToAdjWallSegmentsPointLoad(ByRef iSection As Integer,
                                                                        ByRef xPos As Integer,
                                                                        ByRef desWallPerimeters As List(Of WallModel.WallPerimeter),
                                                                        ByRef desNodes As List(Of NodeTools.Node),
                                                                        ByRef pileKeepOutLocations As List(Of GeometryHelpers.NodeWithLayers),
                                                                        ByRef iLoadPos As Integer) As Double
            Dim i As Integer
            Dim iStage As Integer
            Dim iConnectedSeg As Integer
            CalculateLineLoadDueToAdjWallSegmentsPointLoad = 0.0#
            'loop through all wall perimeters on this model
            For i = 0 To desWallPerimeters.Count - 1
                'Check if this wall perimeter is used on this iSection (at least on one wall segment)
                iStage = Math.Min(iSection, desWallPerimeters(i).IsActive.GetUpperBound(0))
                If Not desWallPerimeters(i).IsActive(iStage) Then
                    GoTo NextWallPerimeter
                End If
                Dim ConnectedWallSegs As New List(Of Integer)
                ConnectedWallSegs = desWallPerimeters(i).GenerateListOfConnectedWallSegments(xPos)
                If ConnectedWallSegs.Count > 0 Then
                    For iConnectedSeg = 0 To ConnectedWallSegs.Count - 1
                        ' This waler's own segment, WS_Index on perimeter WP_Index, is skipped so its
                        ' own wall load is not counted again as an adjacent share.
                        If i <> Me.WP_Index OrElse ConnectedWallSegs(iConnectedSeg) <> Me.WS_Index Then
                            'Then this wall contributes
                            CalculateLineLoadDueToAdjWallSegmentsPointLoad += CalculateLineLoadDueToAdjWallSeg(iStage, desWallPerimeters, desWallPerimeters(i).SEGS(ConnectedWallSegs(iConnectedSeg)), desNodes, pileKeepOutLocations, iLoadPos)
                        End If
                    Next
                End If
NextWallPerimeter:
            Next i
        End Function
        Public Function IntegrateWalerLineLoad(ByRef iStart As Integer,
                                               ByRef iEnd As Integer,
                                               ByRef iSection As Integer) As Double
            For i As Integer = iStart To iEnd - 1
                ' Trapezoid rule over the stations from iStart to iEnd: each interval adds the
                ' mean of its two WeightJ values times its length. For example, WeightJ of 10 and
                ' 20 at stations 2.0 apart adds 0.5 × (10 + 20) × 2.0 = 30. When iEnd is not above
                ' iStart the loop does not run and the result is 0.
                IntegrateWalerLineLoad += CDbl(0.5) * (Me.Results.RES(iSection).WeightJ(i) + Me.Results.RES(iSection).WeightJ(i + 1)) * (Me.Results.SpanLength(i + 1) - Me.Results.SpanLength(i))
            Next
        End Function
        ''' <summary>
        ''' Place point loads for pile systems within the designated limits
        ''' </summary>
        ''' <param name="iSection"></param>
        ''' <param name="WList"></param>
        ''' <param name="SLR_Avg_Next_L"></param>
        ''' <param name="iStartLoad"></param>
        ''' <param name="iEndLoad"></param>
        ''' <param name="WallLine"></param>
        ''' <remarks></remarks>
        Public Sub PlacePilePointLoadsWithinLimits(ByRef iSection As Integer,
                                                   ByRef WList As CountryLookup.ProjectModel,
                                                   ByRef SLR_Avg_Next_L As Double,
                                                   ByRef iStartLoad As Integer,
                                                   ByRef iEndLoad As Integer,
                                                   ByRef WallLine As WallModel.WallSegment)
            Dim pileLocations As New List(Of Double)
            ' Only PinNone and SupportPinned produce point loads. AnalysisFull, or any other
            ' value, returns without touching the loads.
            Select Case Me.LoadAnalysisMode
                Case PinNone
                    pileLocations = WallLine.GetPositionOfSingleWallItems(Me.Elevation, New List(Of Integer) From {0, BinaryResources.GetInt(2)}, WList)
                    If pileLocations.Count = 0 Then Exit Sub
                Case SupportPinned
                    pileLocations = WallLine.GetPositionOfSingleWallItems(Me.Elevation, New List(Of Integer), WList)
                    If pileLocations.Count = 0 Then Exit Sub
                Case AnalysisFull
                    Exit Sub
            End Select
            If pileLocations.Count = 0 Then Exit Sub
            ' Tributary lengths are taken between neighbours in list order, so the list must
            ' ascend before the loads are placed.
            pileLocations.Sort()
            If SLR_Avg_Next_L <> 0.0# Then
                GeometryHelpers.ListAddVal(pileLocations, SLR_Avg_Next_L)
            End If
            Dim pileLoads As List(Of Double) = New List(Of Double)
            pileLoads = Me.PlacePilePointLoadsBaseWithLimits(iSection, pileLocations, iStartLoad, iEndLoad)
            Dim iPos As Integer
            'reset waler loads
            Me.Results.RES(iSection).QL(iStartLoad) = 0.0#
            Me.Results.RES(iSection).QL(iEndLoad) = 0.0#
            For i As Integer = 0 To Math.Min(pileLocations.Count - 1, pileLoads.Count - 1)
                iPos = Find_iAtX(pileLocations(i))
                ' QL is set, not added to, so a value already at that station is replaced.
                Me.Results.RES(iSection).QL(iPos) = pileLoads(i)
            Next
            'reset the distributed loads
            For iPos = iStartLoad To iEndLoad
                Me.Results.RES(iSection).WeightI(iPos) = 0.0#
                Me.Results.RES(iSection).WeightJ(iPos) = 0.0#
            Next
        End Sub
        ''' <summary>
        ''' Places bracket point loads along a wall segment at the locations of the attached struts.
        ''' </summary>
        ''' <param name="iSection"></param>
        ''' <param name="desWallPerimeters"></param>
        ''' <param name="desNodes"></param>
        ''' <param name="desKeepOutLocations"></param>
        ''' <param name="Wlist"></param>
        ''' <param name="SLR_Avg_Next_L"></param>
        ''' <param name="iStartLoad"></param>
        ''' <param name="iEndLoad"></param>
        Public Sub PlaceBracketPointLoads(ByRef iSection As Integer,
                                          ByRef desWallPerimeters As List(Of WallModel.WallPerimeter),
                                          ByRef desNodes As List(Of NodeTools.Node),
                                          ByRef desKeepOutLocations As List(Of GeometryHelpers.NodeWithLayers),
                                          ByRef Wlist As CountryLookup.ProjectModel,
                                          ByRef SLR_Avg_Next_L As Double,
                                          ByRef iStartLoad As Integer,
                                          ByRef iEndLoad As Integer)
            Dim iLoadIndexes As List(Of Integer) = StrutHelpers.Strut.ReturnIndexesAttachedToWalerForStage(Wlist.Struts, Me.Tag, iSection, BinaryResources.GetInt(15))
            If iLoadIndexes Is Nothing OrElse iLoadIndexes.Count = 0 Then Exit Sub
            Dim iLoad As Integer
            Dim pileLocationsAdjusted As New List(Of Double)
            Dim startEndNodes As List(Of NodeTools.Node) = Me.GetStartEndNodes(desNodes, desKeepOutLocations, Wlist.WallPerimeters, Wlist.Walers, True)
            ' The length is measured in plan only, so a height difference between the two nodes
            ' does not change it.
            Dim BracingLineLength As Double = GeometryHelpers.Node_DistancePlan(startEndNodes(1), startEndNodes(0))
            Dim pileLocations As List(Of Double)
            For i As Integer = 0 To iLoadIndexes.Count - 1
                iLoad = iLoadIndexes(i)
                ' Offsets measured from the far end are turned into distances from the start. For
                ' example, a length of 20 and an offset of 3 give 17.
                If Wlist.Struts(iLoad).OffsetStartFromEnd = False Then
                    pileLocationsAdjusted.Add(Wlist.Struts(iLoad).OFFset1)
                Else
                    pileLocationsAdjusted.Add(BracingLineLength - Wlist.Struts(iLoad).OFFset1)
                End If
            Next
            ' Sorting is needed because strut order in the list does not follow position, and
            ' tributary lengths need ascending order.
            pileLocationsAdjusted.Sort()
            If SLR_Avg_Next_L <> 0.0# Then
                GeometryHelpers.ListAddVal(pileLocationsAdjusted, SLR_Avg_Next_L)
            End If
            pileLocations = New List(Of Double)
            'Place point loads along the wall
            pileLocations = Me.PlacePilePointLoadsWithAdjacentWalls(iSection,
                                                                    pileLocationsAdjusted,
                                                                    desWallPerimeters,
                                                                    desNodes,
                                                                    desKeepOutLocations)
            Dim iPos As Integer
            'reset waler loads
            Me.Results.RES(iSection).QL(iStartLoad) = 0.0#
            Me.Results.RES(iSection).QL(iEndLoad) = 0.0#
            ' Loads pair with locations by index. If fewer loads than locations come back, the
            ' extra locations get none.
            For k As Integer = 0 To Math.Min(pileLocationsAdjusted.Count - 1, pileLocations.Count - 1)
                iPos = Find_iAtX(pileLocationsAdjusted(k))
                Me.Results.RES(iSection).QL(iPos) = pileLocations(k)
            Next
            'reset the distributed loads
            For iPos = iStartLoad To iEndLoad
                Me.Results.RES(iSection).WeightI(iPos) = 0.0#
                Me.Results.RES(iSection).WeightJ(iPos) = 0.0#
            Next
        End Sub
        ''' <summary>
        ''' Place bracket loads for a bracing line
        ''' </summary>
        ''' <param name="iSection"></param>
        ''' <param name="desWallPerimeters"></param>
        ''' <param name="desNodes"></param>
        ''' <param name="desKeepOutLocations"></param>
        ''' <param name="BracingLine"></param>
        ''' <param name="RES"></param>
        ''' <param name="LC"></param>
        ''' <param name="BLDSlist"></param>
        ''' <param name="BLS"></param>
        ''' <param name="Wlist"></param>
        ''' <param name="bIsEndSection"></param>
        ''' <remarks>called by: PlaceLoads</remarks>
        Public Sub PlacePilePointLoadsForBracingLine(ByRef iSection As Integer,
                                                     ByRef desWallPerimeters As List(Of WallModel.WallPerimeter),
                                                     ByRef desNodes As List(Of NodeTools.Node),
                                                     ByRef desKeepOutLocations As List(Of GeometryHelpers.NodeWithLayers),
                                                     ByRef BracingLine As BracingModel.BracingLine,
                                                     ByRef RES() As SummaryTableBuilder.DesignSection,
                                                     ByRef LC As List(Of AnchorModule2.Anchor),
                                                     ByRef BLDSlist As List(Of StrutHelpers.Strut),
                                                     ByRef BLS As List(Of Waler),
                                                     ByRef Wlist As CountryLookup.ProjectModel,
                                                     ByRef bIsEndSection As Boolean)
            Dim pileLocations As New List(Of Double)
            Select Case Me.LoadAnalysisMode
                Case PinNone
                    ' With no items found, PinNone falls back to end loads taken from the bracing
                    ' line. SupportPinned places nothing in that case.
                    pileLocations = desWallPerimeters(Me.WP_Index).SEGS(Me.WS_Index).GetPositionOfSingleWallItems(Me.Elevation, New List(Of Integer) From {0, BinaryResources.GetInt(2)}, Wlist)
                    If pileLocations.Count = 0 Then
                        'Place bracing line end loads
                        Me.AddBracingLineLoadsBothEnds(iSection, RES, desWallPerimeters, desNodes, desKeepOutLocations, BracingLine, LC, BLDSlist, BLS)
                        Exit Sub
                    End If
                Case AnalysisFull
                    'Place bracing line end loads
                    Me.AddBracingLineLoadsBothEnds(iSection, RES, desWallPerimeters, desNodes, desKeepOutLocations, BracingLine, LC, BLDSlist, BLS)
                    Exit Sub
                Case SupportPinned
                    pileLocations = desWallPerimeters(Me.WP_Index).SEGS(Me.WS_Index).GetPositionOfSingleWallItems(Me.Elevation, New List(Of Integer), Wlist)
                    If pileLocations.Count = 0 Then
                        Exit Sub
                    End If
            End Select
            If pileLocations.Count = 0 Then
                Exit Sub
            End If
            Dim WallSegNodes As List(Of NodeTools.Node) = Me.GetStartEndNodes(desNodes, desKeepOutLocations, desWallPerimeters, BLS, False)
            Dim my_Node As NodeTools.Node = desNodes(Me.GetStartNodeIndex(desWallPerimeters(Me.WP_Index).SEGS(Me.WS_Index)))
            ' The plan distance from the bracing line start node to this segment's start node
            ' moves the locations onto this segment's axis. For example, with an offset of 5, a
            ' location at 7 becomes 2 and a location at 3 becomes −2.
            Dim BracingLineWallOffset As Double = GeometryHelpers.Node_DistancePlan(WallSegNodes(1), my_Node)
            Dim i As Integer
            'Adjust the locations to be from the start of this wall segment
            For i = 0 To pileLocations.Count - 1
                pileLocations(i) -= BracingLineWallOffset
            Next
            Dim pileLoads As List(Of Double) = New List(Of Double)
            pileLoads = Me.PlacePilePointLoadsWithAdjacentWallsForBracingLine(iSection,
                                                                    pileLocations,
                                                                    desWallPerimeters,
                                                                    desNodes,
                                                                    desKeepOutLocations)
            'remove locations outside the span (because these were not included in the pileLoads)
            For i = pileLocations.Count - 1 To 0 Step -1
                Dim iAtLoc As Integer = Find_iAtX(pileLocations(i))
                If iAtLoc < 0 Or iAtLoc > Me.Results.SpanLength.GetUpperBound(0) Then
                    pileLocations.RemoveAt(i)
                End If
            Next
            Dim iPos As Integer
            'reset waler loads
            Me.Results.RES(iSection).QL(0) = 0.0#
            Me.Results.RES(iSection).QL(Me.Results.RES(iSection).QL.GetUpperBound(0)) = 0.0#
            For i = 0 To pileLocations.Count - 1
                iPos = Find_iAtX(pileLocations(i))
                ' A negative station index leaves that load unplaced.
                If iPos >= 0 Then
                    Me.Results.RES(iSection).QL(iPos) = pileLoads(i)
                End If
            Next
            'reset the distributed loads
            For iPos = 0 To Me.Results.RES(iSection).WeightI.GetUpperBound(0)
                Me.Results.RES(iSection).WeightI(iPos) = 0.0#
                Me.Results.RES(iSection).WeightJ(iPos) = 0.0#
            Next
        End Sub
        ''' <summary>
        ''' Places static bracing line loads at both ends of the waler on the section when depth-varying bracing is used
        ''' </summary>
        ''' <param name="iSection">the analysis section</param>
        ''' <param name="RES">the result array</param>
        ''' <remarks>
        ''' called by : subroutine PlaceLoads
        ''' </remarks>
        Public Sub AddBracingLineLoadsBothEnds(ByRef iSection As Integer,
                                           ByRef RES() As SummaryTableBuilder.DesignSection,
                                           ByRef desWallPerimeters As List(Of WallModel.WallPerimeter),
                                           ByRef desNodes As List(Of NodeTools.Node),
                                           ByRef desKeepOutLocations As List(Of GeometryHelpers.NodeWithLayers),
                                           ByRef BracingLine As BracingModel.BracingLine,
                                           ByRef LC As List(Of AnchorModule2.Anchor),
                                           ByRef BLDSlist As List(Of StrutHelpers.Strut),
                                           ByRef BLS As List(Of Waler))
            ' The two calls write opposite ends of QL, so their order matters only when QL has a
            ' single station.
            AddBracingLineLoadForPreviousSection(iSection, RES, desWallPerimeters, desNodes, desKeepOutLocations, BracingLine, LC, BLDSlist, BLS)
            AddBracingLineLoadForNextSection(iSection, RES, desWallPerimeters, desNodes, desKeepOutLocations, BracingLine, LC, BLDSlist, BLS)
        End Sub
        ''' <summary>
        ''' Place bracing line loads at the previous bracing line section
        ''' </summary>
        ''' <param name="iSection"></param>
        ''' <param name="RES"></param>
        ''' <param name="BracingLine"></param>
        ''' <remarks></remarks>
        Public Sub AddBracingLineLoadForPreviousSection(ByRef iSection As Integer,
                                           ByRef RES() As SummaryTableBuilder.DesignSection,
                                           ByRef desWallPerimeters As List(Of WallModel.WallPerimeter),
                                           ByRef desNodes As List(Of NodeTools.Node),
                                           ByRef desKeepOutLocations As List(Of GeometryHelpers.NodeWithLayers),
                                           ByRef BracingLine As BracingModel.BracingLine,
                                           ByRef LC As List(Of AnchorModule2.Anchor),
                                           ByRef BLDSlist As List(Of StrutHelpers.Strut),
                                           ByRef BLS As List(Of Waler))

            Dim PreviousBracedPosition As Double
            ShoringSupportModule.WalerSupportCalculations.BracedLinePositioning.BraceLineFindPreviousBracedPositionOnLine(iSection, BracingLine.Tag, Me.X_START.X, BLS, LC, BLDSlist, PreviousBracedPosition, BracingLine.Nodes(0).X, True)
            ' When no braced position lies before X_START, QL(0) is left unchanged.
            If PreviousBracedPosition >= Me.X_START.X Then Exit Sub
            ' The start load covers half the gap back to the previous braced position. For
            ' example, previous 4 and start 10 integrate the bracing line load from 7 to 10.
            Dim StartLineLoad As Double = BracingLine.IntegrateLoad(RES, iSection, 0.5 * (PreviousBracedPosition + Me.X_START.X), Me.X_START.X)
            ' This replaces any value already at the first station rather than adding to it.
            Me.Results.RES(iSection).QL(0) = StartLineLoad
        End Sub
        ''' <summary>
        ''' Place bracing line loads at the next bracing line section
        ''' </summary>
        ''' <param name="iSection"></param>
        ''' <param name="RES"></param>
        ''' <param name="BracingLine"></param>
        ''' <remarks></remarks>
        Public Sub AddBracingLineLoadForNextSection(ByRef iSection As Integer,
                                           ByRef RES() As SummaryTableBuilder.DesignSection,
                                           ByRef desWallPerimeters As List(Of WallModel.WallPerimeter),
                                           ByRef desNodes As List(Of NodeTools.Node),
                                           ByRef desKeepOutLocations As List(Of GeometryHelpers.NodeWithLayers),
                                           ByRef BracingLine As BracingModel.BracingLine,
                                           ByRef LC As List(Of AnchorModule2.Anchor),
                                           ByRef BLDSlist As List(Of StrutHelpers.Strut),
                                           ByRef BLS As List(Of Waler))
            Dim NextBracedPosition As Double
            Dim lastBracingLineX As Double = BracingLine.Nodes(BracingLine.Nodes.Count - 1).X
            ShoringSupportModule.WalerSupportCalculations.BracedLinePositioning.BraceLineFindNextBracedPositionOnLine(iSection, BracingLine.Tag, lastBracingLineX, Me.X_END.X, BLS, LC, BLDSlist, NextBracedPosition, True)
            ' When no braced position lies beyond X_END, the last station is left unchanged.
            If NextBracedPosition <= Me.X_END.X Then Exit Sub
            ' The end load covers half the gap to the next braced position. For example, end 20
            ' and next 30 integrate from 20 to 25.
            Dim EndLineLoad As Double = BracingLine.IntegrateLoad(RES, iSection, Me.X_END.X, 0.5 * (NextBracedPosition + Me.X_END.X))
            Dim iLastPos As Integer = Me.Results.RES(iSection).QL.GetUpperBound(0)
            Me.Results.RES(iSection).QL(iLastPos) = EndLineLoad
        End Sub
        Public Function GetBracingLineByTag(ByRef bracingLineTag As String,
                                            ByRef desWallPerimeters As List(Of WallModel.WallPerimeter)) As BracingModel.BracingLine
            GetBracingLineByTag = Nothing
            If desWallPerimeters.Count <= 0 Then Exit Function
            For i As Integer = 0 To desWallPerimeters.Count - 1
                ' The GoTo skips to the next item, the same as Continue For.
                If desWallPerimeters(i).SEGS.Count <= 0 Then GoTo NextPerimeter
                For j As Integer = 0 To desWallPerimeters(i).SEGS.Count - 1
                    If desWallPerimeters(i).SEGS(j).BracingLines.Count <= 0 Then GoTo NextSegment
                    For k As Integer = 0 To desWallPerimeters(i).SEGS(j).BracingLines.Count - 1
                        ' Tags compare without regard to case. The first match in perimeter,
                        ' segment and line order wins, and Nothing is returned when none matches.
                        If bracingLineTag.ToUpper = desWallPerimeters(i).SEGS(j).BracingLines(k).Tag.ToUpper Then
                            Return desWallPerimeters(i).SEGS(j).BracingLines(k)
                        End If
                    Next
NextSegment:
                Next
NextPerimeter:
            Next
        End Function
        ''' <summary>
        ''' Index of the wall perimeter
        ''' </summary>
        ''' <param name="wallSegIndex">the index of the wall segment</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetWallPerimeterIndex(ByRef wallSegIndex As Integer,
                                     ByRef desWallPerimeters As List(Of WallModel.WallPerimeter)) As Integer
            ' By default this waler's own perimeter and segment are used. The segment index goes
            ' back through the ByRef argument, so the caller's variable is always overwritten.
            GetWallPerimeterIndex = Me.WP_Index
            wallSegIndex = WS_Index
            'Use the corresponding wall per wall seg if connected to a bracing line
            If Me.ConnectToBracingLine Then
                Dim connLineTag As String = Me.ConnectedBracingLineTag
                For i As Integer = 0 To desWallPerimeters.Count - 1
                    If desWallPerimeters(i).SEGS.Count <= 0 Then GoTo NextPerimeter
                    For j As Integer = 0 To desWallPerimeters(i).SEGS.Count - 1
                        If desWallPerimeters(i).SEGS(j).BracingLines.Count <= 0 Then GoTo NextSegment
                        For k As Integer = 0 To desWallPerimeters(i).SEGS(j).BracingLines.Count - 1
                            ' The first segment carrying the connected tag, compared without
                            ' regard to case, wins.
                            If connLineTag.ToUpper = desWallPerimeters(i).SEGS(j).BracingLines(k).Tag.ToUpper Then
                                GetWallPerimeterIndex = i
                                wallSegIndex = j
                                Exit Function
                            End If
                        Next
NextSegment:
                    Next
NextPerimeter:
                Next
            End If
        End Function
        ''' <summary>
        ''' Gets the elevation at the start and end nodes
        ''' </summary>
        ''' <param name="BracingLine"></param>
        ''' <remarks></remarks>
        Public Sub SetElevationFromBracingLine(ByRef BracingLine As BracingModel.BracingLine)
            Dim StartIsWithin As Boolean
            ' Z is overwritten even when the position lies outside the bracing line.
            Me.X_START.Z = BracingLine.GetElevationAtL(Me.X_START.X, False, StartIsWithin)
            Dim EndIsWithin As Boolean
            Me.X_END.Z = BracingLine.GetElevationAtL(Me.X_END.X, False, EndIsWithin)
            ' Both ends within gives the mean elevation, for example 2.0 and 3.0 give 2.5. One end
            ' within uses that end. With neither within, Elevation keeps its earlier value.
            If StartIsWithin = True And EndIsWithin = True Then
                Me.Elevation = 0.5 * (Me.X_END.Z + Me.X_START.Z)
            ElseIf StartIsWithin = True And EndIsWithin = False Then
                Me.Elevation = Me.X_START.Z
            ElseIf StartIsWithin = False And EndIsWithin = True Then
                Me.Elevation = Me.X_END.Z
            End If
        End Sub
        ''' <summary>
        ''' Gets the bracing line indicated by its Tag
        ''' </summary>
        ''' <param name="bracingLineTag">The bracing line tag</param>
        ''' <param name="WallPerimeter">The wall perimeter</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetBracingLineByTagOnWallPerimeter(ByRef bracingLineTag As String,
                                      ByRef WallPerimeter As WallModel.WallPerimeter) As BracingModel.BracingLine
            If WallPerimeter.SEGS.Count <= 0 Then GoTo NextSegment
            For j As Integer = 0 To WallPerimeter.SEGS.Count - 1
                If WallPerimeter.SEGS(j).BracingLines.Count <= 0 Then GoTo NextBracingLine
                For k As Integer = 0 To WallPerimeter.SEGS(j).BracingLines.Count - 1
                    ' Same case-blind, first-match rule as GetBracingLineByTag, limited to one
                    ' perimeter.
                    If bracingLineTag.ToUpper = WallPerimeter.SEGS(j).BracingLines(k).Tag.ToUpper Then
                        Return WallPerimeter.SEGS(j).BracingLines(k)
                    End If
                Next
NextBracingLine:
            Next
NextSegment:
            Return Nothing
        End Function
        ''' <summary>
        ''' IMPORTANT NOTE: IT IS ASSUMED THAT ONLY ONE CONNECTED WALL SEGMENTS FORMS AN INWARDS
        ''' </summary>
        ''' <param name="WALLS_STAGES_EXT"></param>
        ''' <param name="bStartNode"></param>
        ''' <param name="desWalerSegment"></param>
        ''' <param name="iNode"></param>
        ''' <returns></returns>
        ''' <remarks>this function is also used by the waler reporting page</remarks>
        Public Function WallSegmentFormsReentrantCorner(ByRef WALLS_STAGES_EXT As List(Of Waler),
                                                          ByVal bStartNode As Boolean,
                                                          ByRef desWalerSegment As Waler,
                                                          ByRef desNodes As List(Of NodeTools.Node),
                                                          ByRef desKeepOutLocations As List(Of GeometryHelpers.NodeWithLayers),
                                                          ByRef desWallPerimeters As List(Of WallModel.WallPerimeter),
                                                          ByRef WList As CountryLookup.ProjectModel,
                                                          Optional ByRef iNode As Integer = -1) As Boolean
            Dim ConnectedNodes1 As New List(Of NodeTools.Node)
            ConnectedNodes1 = Me.GetStartEndNodes(desNodes, desKeepOutLocations, desWallPerimeters, WALLS_STAGES_EXT, bStartNode)
            Dim ConnectedNodes2 As New List(Of NodeTools.Node)
            ConnectedNodes2 = desWalerSegment.GetStartEndNodes(desNodes, desKeepOutLocations, desWallPerimeters, WALLS_STAGES_EXT, bStartNode)

            Dim MidNode As NodeTools.Node
            Dim bConStart1 As Boolean
            Dim bConStart2 As Boolean
            Dim counter As Integer
            'find the mid-node
            For counter = 0 To ConnectedNodes2.Count - 1
                ' A node of the other segment that also appears in this segment's start/end nodes
                ' is the shared corner node. If several match, the last one is kept as MidNode.
                ' With no match the function returns False before any angle work.
                If ConnectedNodes1.Contains(ConnectedNodes2(counter)) Then
                    GeometryHelpers.Copy_Node3D(ConnectedNodes2(counter), MidNode)
                    WallSegmentFormsReentrantCorner = True
                End If
            Next counter
            If WallSegmentFormsReentrantCorner = False Then
                Exit Function
            End If

            ' These flags tell GetHorizontalAngleRAD which end each segment is read from. When
            ' both second nodes coincide, both flags are set.
            If GeometryHelpers.NodesMatchPlan(ConnectedNodes1(1), ConnectedNodes2(0), False) Then
                bConStart1 = True
            End If
            If GeometryHelpers.NodesMatchPlan(ConnectedNodes1(0), ConnectedNodes2(1), False) Then
                bConStart2 = True
            End If
            If GeometryHelpers.NodesMatchPlan(ConnectedNodes2(1), ConnectedNodes1(1), False) Then
                bConStart1 = True
                bConStart2 = True
            End If
            iNode = 0
            ' iNode is returned through the ByRef argument: 1 when the other segment connects at
            ' its start, otherwise 0.
            If bConStart2 = True Then
                iNode = 1
            End If
            'Get the angles of the connected wall segments
            Dim HorzAngleRad0 As Double = GetHorizontalAngleRAD(desNodes, desKeepOutLocations, desWallPerimeters, bConStart1)
            Dim HorzAngleRad1 As Double = desWalerSegment.GetHorizontalAngleRAD(desNodes, desKeepOutLocations, desWallPerimeters, bConStart2)
            ' Only roughly perpendicular corners are tested. The angle difference is rounded to
            ' 0.1 rad and |sin| to one decimal, so the rounded difference must be 1.3 to 1.8 rad
            ' (about 75° to 103°), or the same plus or minus π. Any other pair returns False.
            If Math.Round(Math.Abs(Math.Sin(Math.Round(HorzAngleRad1 - HorzAngleRad0, 1))), 1) = 1 Then
                Dim Dy, DY1 As Double
                ' Adding the two unit direction vectors gives a vector along their bisector. For
                ' example, angles 0 and π/2 give (1, 1).
                Dy = Math.Cos(HorzAngleRad1) + Math.Cos(HorzAngleRad0)
                DY1 = Math.Sin(HorzAngleRad1) + Math.Sin(HorzAngleRad0)
                Dim X0 As Double = 0.0#
                Dim Y0 As Double = 0.0#
                Dim Fi As Double = GeometryHelpers.FindAnglefromX(Dy, DY1, X0, Y0)

                'Take a test point along the bisector of the two wall segments
                Dim TestDistance As Double = 1000.0#
                Dim xE As Double = MidNode.X + TestDistance * Math.Cos(Fi)
                Dim yE As Double = MidNode.Y + TestDistance * Math.Sin(Fi)

                Return WList.Perimeters(desWallPerimeters(Me.WP_Index).PER_Index).PointIsWithinPerimeter(desNodes, desKeepOutLocations, xE, yE)
            Else
                WallSegmentFormsReentrantCorner = False
            End If
        End Function
        ''' <summary>
        ''' Gets the plan distance from the end node of this waler segment to its intersection with a line
        ''' </summary>
        ''' <param name="FromPt">The start point of the line</param>
        ''' <param name="Direction">The direction of the line</param>
        ''' <param name="PointXY">The intersection point</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function LineWaleSegmentIntersectionFromStart(ByRef FromPt As NodeTools.Node,
                                                      ByRef Direction As Double,
                                                      ByRef desNodes As List(Of NodeTools.Node),
                                                      ByRef desKeepOutLocations As List(Of GeometryHelpers.NodeWithLayers),
                                                      ByRef desWallPerimeters As List(Of WallModel.WallPerimeter),
                                                      ByRef PointXY As NodeTools.Node,
                                                      ByRef WALLS_STAGES_EXT As List(Of Waler),
                                                      ByRef bStartNode As Boolean) As Double
            ' The resource default is returned unchanged when the line misses the segment.
            LineWaleSegmentIntersectionFromStart = BinaryResources.GetDouble(3)
            Dim ConnectedNodes As New List(Of NodeTools.Node)
            ConnectedNodes = Me.GetStartEndNodes(desNodes, desKeepOutLocations, desWallPerimeters, WALLS_STAGES_EXT, bStartNode)
            If GeometryHelpers.VectorLineSegmentIntersect(FromPt,
                                          Direction,
                                          ConnectedNodes(1), ConnectedNodes(0),
                                          PointXY,
                                          True) = True Then
                ' The distance is measured in plan from the second of the start/end nodes.
                LineWaleSegmentIntersectionFromStart = GeometryHelpers.Node_DistancePlan(ConnectedNodes(1), PointXY)
            End If

        End Function
    End Class

End Module

Partial Module ShoringSupportModule
    Partial Public Class WalerSupportCalculations

        ''' <summary>
        ''' Positions along a bracing line (the station X that walers and anchors hold on it) where the
        ''' line is braced: the ends of the walers connected to the line and the heads of the anchors
        ''' connected to it.
        ''' </summary>
        Partial Public Class BracedLinePositioning

            Private Shared Function BracedPositionsOnLine(ByRef BracingLineTag As String, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Anchors As List(Of AnchorModule2.Anchor)) As List(Of Double)
                Dim positions As New List(Of Double)
                If Walers IsNot Nothing Then
                    For Each w As WalerAnalysis.Waler In Walers
                        If w.ConnectToBracingLine AndAlso w.ConnectedBracingLineTag = BracingLineTag Then
                            positions.Add(w.X_START.X)
                            positions.Add(w.X_END.X)
                        End If
                    Next
                End If
                If Anchors IsNot Nothing Then
                    For Each a As AnchorModule2.Anchor In Anchors
                        If a.ConnectToBracingLineStart AndAlso a.ConnectBracingLineTagStart = BracingLineTag Then positions.Add(a.X_START.X)
                    Next
                End If
                Return positions
            End Function

            ''' <summary>
            ''' The nearest braced position before X on the line (not before LineStartX); X itself when
            ''' none lies there. Strict leaves out a position equal to X.
            ''' </summary>
            Public Shared Sub BraceLineFindPreviousBracedPositionOnLine(ByRef iSection As Integer, ByRef BracingLineTag As String, ByVal X As Double, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Anchors As List(Of AnchorModule2.Anchor), ByRef Struts As List(Of StrutHelpers.Strut), ByRef PreviousPosition As Double, ByVal LineStartX As Double, ByVal Strict As Boolean)
                PreviousPosition = X
                Dim found As Boolean = False
                For Each p As Double In BracedPositionsOnLine(BracingLineTag, Walers, Anchors)
                    If p < LineStartX Then Continue For
                    If p > X OrElse (Strict AndAlso p = X) Then Continue For
                    If Not found OrElse p > PreviousPosition Then PreviousPosition = p : found = True
                Next
            End Sub

            ''' <summary>
            ''' The nearest braced position after X on the line (not past LineEndX); X itself when none
            ''' lies there. Strict leaves out a position equal to X.
            ''' </summary>
            Public Shared Sub BraceLineFindNextBracedPositionOnLine(ByRef iSection As Integer, ByRef BracingLineTag As String, ByVal LineEndX As Double, ByVal X As Double, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Anchors As List(Of AnchorModule2.Anchor), ByRef Struts As List(Of StrutHelpers.Strut), ByRef NextPosition As Double, ByVal Strict As Boolean)
                NextPosition = X
                Dim found As Boolean = False
                For Each p As Double In BracedPositionsOnLine(BracingLineTag, Walers, Anchors)
                    If p > LineEndX Then Continue For
                    If p < X OrElse (Strict AndAlso p = X) Then Continue For
                    If Not found OrElse p < NextPosition Then NextPosition = p : found = True
                Next
            End Sub

            ''' <summary>
            ''' The anchors connected to the line take the line's elevation at their station (as a
            ''' waler does in SetElevationFromBracingLine); one outside the line keeps its own.
            ''' </summary>
            Public Shared Sub BraceLineAdjustSupportElevationOnLine(ByRef BracingLine As BracingModel.BracingLine, ByRef Anchors As List(Of AnchorModule2.Anchor), ByRef Struts As List(Of StrutHelpers.Strut))
                If BracingLine.Nodes.Count = 0 Then Exit Sub
                For Each a As AnchorModule2.Anchor In Anchors
                    If Not (a.ConnectToBracingLineStart AndAlso a.ConnectBracingLineTagStart = BracingLine.Tag) Then Continue For
                    Dim isWithin As Boolean
                    Dim z As Double = BracingLine.GetElevationAtL(a.X_START.X, False, isWithin)
                    If isWithin Then a.X_START.Z = z
                Next
            End Sub
        End Class
    End Class
End Module
