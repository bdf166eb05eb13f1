Partial Module AlignmentModule
    Partial Public Class AligmentBuilder

        ''' <summary>
        ''' Snaps a proposed alignment to nearby controller stations, then trims or extends it at
        ''' the end controller. It picks candidate station segments along each leg, generates
        ''' intermediate stations and scores the result. NewAligment is edited in place and also
        ''' returned. StartController, EndController and their index refs are replaced by the
        ''' nearest stations when any lie within RadiusOfSelectionForAligmentOpposingStations, and
        ''' WC receives the weighted cost. As a side effect, segment colours in ModelService are
        ''' overwritten with red, gold and olive.
        ''' </summary>
        Public Shared Function CreateSubwayAligmentStations(ByRef StartController As StationPlanning.StationCandidate, ByRef EndController As StationPlanning.StationCandidate, ByRef StartControllerIndexRef As Integer, ByRef EndControllerIndexRef As Integer, ByRef NewAligment As Alignment, ByRef ModelService As CountryLookup.ProjectModel, ByRef WC As Double, Optional FreeAngle As Double = 0, Optional Length As Double = 50, Optional RadiusOfSelectionForAligmentOpposingStations As Double = 200, Optional RadiusofSelectionForAligmentConnectionToStartController As Double = 200, Optional RadiusofSelectionForAligmentsConnectedToNextStartController As Double = 500, Optional IgnoreDestinationControllerRadiusLimit As Double = 1500, Optional MustReachNextStartController As Boolean = False, Optional NaligmentCount As Integer = 0)
            Dim StartStationPoint As New SlabReinforcement.SlabPoint
            Dim EndStationPoint As New SlabReinforcement.SlabPoint

            Dim IndexOfAligmentConnectedToStartController As New List(Of Integer)
            Dim BestOptionsOfAligments As New List(Of StationPlanning.StationCandidate)
            Dim StartControllerOptions As New List(Of StationPlanning.StationCandidate)
            Dim EndControllerOptions As New List(Of StationPlanning.StationCandidate)


            Dim NewAligmentClone As Alignment = NewAligment.Clone(True)
            NewAligmentClone.Points.Clear()
            NewAligmentClone.Stations.Clear()
            ' These are read before any trimming, so the nearby-station search below uses the
            ' alignment's original first and last points; Points must hold at least one entry.
            StartStationPoint = NewAligment.Points(0).Point
            EndStationPoint = NewAligment.Points(NewAligment.Points.Count - 1).Point
            'Search for Neighbour Start controllers in
            Dim ControllersThatAreCloseToStartController As New List(Of List(Of Double))

            Dim ControllersThatAreCloseToStartPointAligment As New List(Of List(Of Double))
            Dim ControllersThatAreCloseToEndPointAligment As New List(Of List(Of Double))
            Dim M2 As Integer

            ' Each station option is located by the PointOfRef of its first segment. A station
            ' within the radius of both ends lands in both lists, each time as an [index,
            ' distance] pair stored as Doubles.
            For m = 0 To ModelService.StationSettings.StationOptions.Count - 1
                Dim Station As SlabReinforcement.SlabPoint = ModelService.StationSettings.StationOptions(m).Segments(0).PointOfRef
                If GeometryHelpers.Node_Distance(StartStationPoint, Station) <= RadiusOfSelectionForAligmentOpposingStations Then
                    Dim D1 As Double = GeometryHelpers.Node_Distance(StartStationPoint, Station)
                    Dim ListToAdd As New List(Of Double)
                    ListToAdd.Add(m)
                    ListToAdd.Add(D1)
                    ControllersThatAreCloseToStartPointAligment.Add(ListToAdd)
                End If
                If GeometryHelpers.Node_Distance(EndStationPoint, Station) <= RadiusOfSelectionForAligmentOpposingStations Then
                    Dim D1 As Double = GeometryHelpers.Node_Distance(EndStationPoint, Station)
                    Dim ListToAdd As New List(Of Double)
                    ListToAdd.Add(m)
                    ListToAdd.Add(D1)
                    ControllersThatAreCloseToEndPointAligment.Add(ListToAdd)
                End If

            Next
            ' Exchange sort, ascending by distance (element 1): the inner loop starts at m and
            ' swaps whenever a later entry is closer, so position m ends up holding the minimum of
            ' the rest. For distances 120, 40, 90 it gives 40, 120, 90 after m=0 and 40, 90, 120
            ' after m=1.
            For m = 0 To ControllersThatAreCloseToStartPointAligment.Count - 1
                For m2 = m To ControllersThatAreCloseToStartPointAligment.Count - 1
                    If ControllersThatAreCloseToStartPointAligment(m)(1) > ControllersThatAreCloseToStartPointAligment(m2)(1) Then
                        Dim ListToSwap As New List(Of Double)
                        ListToSwap.Add(ControllersThatAreCloseToStartPointAligment(m)(0))
                        ListToSwap.Add(ControllersThatAreCloseToStartPointAligment(m)(1))
                        ControllersThatAreCloseToStartPointAligment(m) = ControllersThatAreCloseToStartPointAligment(m2)
                        ControllersThatAreCloseToStartPointAligment(m2) = ListToSwap
                    End If
                Next
            Next
            For m = 0 To ControllersThatAreCloseToEndPointAligment.Count - 1
                For m2 = m To ControllersThatAreCloseToEndPointAligment.Count - 1
                    If ControllersThatAreCloseToEndPointAligment(m)(1) > ControllersThatAreCloseToEndPointAligment(m2)(1) Then
                        Dim ListToSwap As New List(Of Double)
                        ListToSwap.Add(ControllersThatAreCloseToEndPointAligment(m)(0))
                        ListToSwap.Add(ControllersThatAreCloseToEndPointAligment(m)(1))
                        ControllersThatAreCloseToEndPointAligment(m) = ControllersThatAreCloseToEndPointAligment(m2)
                        ControllersThatAreCloseToEndPointAligment(m2) = ListToSwap
                    End If
                Next
            Next
            ' Resets every segment of every station option to red, so the gold and olive marks set
            ' later show only this call's selections.
            For m = 0 To ModelService.StationSettings.StationOptions.Count - 1
                For m2 = 0 To ModelService.StationSettings.StationOptions(m).Segments.Count - 1
                    ModelService.StationSettings.StationOptions(m).Segments(m2).MyColor = Color.Red
                Next

            Next
            ' The stored Double index is converted implicitly back to an Integer to look up the
            ' station, keeping the nearest-first order.
            For m = 0 To ControllersThatAreCloseToStartPointAligment.Count - 1
                StartControllerOptions.Add(ModelService.StationSettings.StationOptions(ControllersThatAreCloseToStartPointAligment(m)(0)))
            Next
            For m = 0 To ControllersThatAreCloseToEndPointAligment.Count - 1
                EndControllerOptions.Add(ModelService.StationSettings.StationOptions(ControllersThatAreCloseToEndPointAligment(m)(0)))
            Next
            ' Index refs are overwritten only when a station was found; otherwise the caller's
            ' values pass through unchanged.
            If ControllersThatAreCloseToEndPointAligment.Count > 0 Then EndControllerIndexRef = ControllersThatAreCloseToEndPointAligment(0)(0)
            If ControllersThatAreCloseToStartPointAligment.Count > 0 Then StartControllerIndexRef = ControllersThatAreCloseToStartPointAligment(0)(0)




            ' The nearest station becomes the start or end controller. With no station in range
            ' the caller's object is kept, so EndController must already be non-null with at least
            ' one segment for the matching below.
            If StartControllerOptions.Count > 0 Then StartController = StartControllerOptions(0)
            If EndControllerOptions.Count > 0 Then EndController = EndControllerOptions(0)

            ' Despite its name, this index locates the end controller on the alignment: the last
            ' point whose X and Y equal the controller's reference point exactly.
            Dim StartControllerIndex = -1
            For m = 0 To NewAligment.Points.Count - 1
                If EndController.Segments(0).PointOfRef.X = NewAligment.Points(m).Point.X And EndController.Segments(0).PointOfRef.Y = NewAligment.Points(m).Point.Y Then
                    StartControllerIndex = m
                End If
            Next
            ' A leg also counts when its length exceeds the distances from both its ends to the
            ' controller, and the controller's perpendicular offset from the leg line is below its
            ' first segment's Length or width. The later point index m then wins, overriding any
            ' exact match. Example: with four points and the controller beside the leg from point
            ' 1 to point 2, the index becomes 2.
            For m = 1 To NewAligment.Points.Count - 1
                Dim pp = ProjectPointToLine(NewAligment.Points(m).Point, NewAligment.Points(m - 1).Point, EndController.Segments(0).PointOfRef)
                Dim D1 = GeometryHelpers.Node_Distance(pp, EndController.Segments(0).PointOfRef)
                Dim D2 = GeometryHelpers.Node_Distance(NewAligment.Points(m).Point, EndController.Segments(0).PointOfRef)
                Dim D3 = GeometryHelpers.Node_Distance(NewAligment.Points(m - 1).Point, EndController.Segments(0).PointOfRef)
                Dim DAx = GeometryHelpers.Node_Distance(NewAligment.Points(m - 1).Point, NewAligment.Points(m).Point)
                If DAx > D2 And DAx > D3 And (D1 < EndController.Segments(0).Length Or D1 < EndController.Segments(0).width) Then
                    StartControllerIndex = m
                End If
            Next

            ' With no match, the controller's reference point is appended as a new final point
            ' copying its X and Y. Otherwise the alignment is cut back to points 0..index
            ' inclusive, copied from a clone because Points is cleared first.
            If StartControllerIndex = -1 Then
                Dim NewPoint As New SlabReinforcement.SlabPoint
                NewPoint.X = EndController.Segments(0).PointOfRef.X
                NewPoint.Y = EndController.Segments(0).PointOfRef.Y
                Dim NewPointToAdd As New AlignmentPoint
                NewPointToAdd.Point = NewPoint
                NewAligment.Points.Add(NewPointToAdd)
            Else
                Dim NewAlignmentToClone As Alignment = NewAligment.Clone(True)
                NewAligment.Points.Clear()
                For m = 0 To StartControllerIndex
                    NewAligment.Points.Add(NewAlignmentToClone.Points(m))
                Next
            End If
            Dim StartControllerPoint As SlabReinforcement.SlabPoint
            Dim EndControllerPoint As SlabReinforcement.SlabPoint
            Dim AngleBetween As Double
            ' Each leg of the trimmed alignment is tested against every station option. A station
            ' accepted on one leg is recorded in IndexOfAligmentConnectedToStartController and not
            ' retested on later legs.
            For m = 1 To NewAligment.Points.Count - 1
                StartControllerPoint = NewAligment.Points(m - 1).Point
                EndControllerPoint = NewAligment.Points(m).Point
                AngleBetween = BinaryResources.GetDouble(8)

                Dim TestPointOk As Boolean
                Dim TestPointIsInEarlierList As Boolean
                For m2 = 0 To ModelService.StationSettings.StationOptions.Count - 1
                    ' AngleBetween is reset to FreeAngle for every station, so the
                    ' endpoint-distance test and GetAligmentsNearAligment both receive FreeAngle
                    ' here.
                    AngleBetween = FreeAngle
                    TestPointOk = True
                    TestPointIsInEarlierList = True
                    ' TestPointIsInEarlierList ends True only when m2 is not yet in the accepted
                    ' list, so True means the station still needs testing.
                    For Each ConnectedIndex In IndexOfAligmentConnectedToStartController
                        If ConnectedIndex = m2 Then
                            TestPointIsInEarlierList = False
                        End If
                    Next
                    If TestPointIsInEarlierList = True Then
                        Dim TestPoint As SlabReinforcement.SlabPoint = ModelService.StationSettings.StationOptions(m2).Segments(0).PointOfRef

                        Dim DistanceToStartOfAligmentNewPoint1 As Double = Math.Abs(GeometryHelpers.Node_Distance(TestPoint, StartControllerPoint))
                        Dim DistanceToEndOfAligmentNewPoint1 As Double = Math.Abs(GeometryHelpers.Node_Distance(TestPoint, EndControllerPoint))
                        ' The perpendicular offset from the station to the leg's line is kept as
                        ' the sort key for the records built below.
                        Dim ProjectionOfTestPointToAligment As SlabReinforcement.SlabPoint = ProjectPointToLine(StartControllerPoint, EndControllerPoint, TestPoint)
                        Dim DistanceFromProjectedPointToStation As Double = Math.Abs(GeometryHelpers.Node_Distance(TestPoint, ProjectionOfTestPointToAligment))

                        ' A station qualifies if it lies within AngleBetween of either leg end ((X
                        ' > A) = False means X <= A), or if GetAligmentsNearAligment reports it
                        ' near the leg. With the default FreeAngle of 0, the distance test passes
                        ' only for a station exactly on a leg end, so acceptance then depends on
                        ' GetAligmentsNearAligment.
                        If ((DistanceToStartOfAligmentNewPoint1 > AngleBetween) = False Or (DistanceToEndOfAligmentNewPoint1 > AngleBetween) = False) Or GetAligmentsNearAligment(ModelService, StartControllerPoint, EndControllerPoint, TestPoint, FreeAngle, AngleBetween, BinaryResources.GetDouble(8)) Then
                            TestPointOk = True
                        Else
                            TestPointOk = False
                        End If
                        If TestPointOk = True Then
                            Dim AnglesBetweenAligmentPoints As New List(Of Double)
                            ' The loop runs over Segments.Count but reads Obstacles(m3) and
                            ' Nodes(m3), so those lists must be at least as long as Segments. Each
                            ' entry is the AnglesDif between the obstacle-to-node direction and
                            ' the leg direction.
                            For m3 = 0 To ModelService.StationSettings.StationOptions(m2).Segments.Count - 1
                                Dim AngleFromNewPointAndControlAligmentPoint As Double = GeometryHelpers.FindAnglefromX(ModelService.StationSettings.StationOptions(m2).Obstacles(m3), ModelService.StationSettings.StationOptions(m2).Nodes(m3))
                                Dim AngleOfAligment As Double = GeometryHelpers.FindAnglefromX(StartControllerPoint, EndControllerPoint)
                                'the angle between the aligment and the one of the other stations in options
                                AnglesBetweenAligmentPoints.Add(AnglesDif(AngleFromNewPointAndControlAligmentPoint, AngleOfAligment))
                            Next
                            Dim MinAngle As Double = BinaryResources.GetDouble(137)
                            Dim MinAngleIndex = -1
                            For m3 = 0 To AnglesBetweenAligmentPoints.Count - 1
                                ' Every segment whose absolute angle difference reaches the
                                ' resource threshold is marked gold and produces a record [station
                                ' index, perpendicular offset, segment index, signed angle
                                ' difference]. One station can yield several records, and MinAngle
                                ' holds the current segment's value rather than a running minimum.
                                If Math.Abs(AnglesBetweenAligmentPoints(m3)) >= BinaryResources.GetDouble(3055) Then
                                    ModelService.StationSettings.StationOptions(m2).Segments(m3).MyColor = System.Drawing.Color.Gold
                                    MinAngleIndex = m3
                                    MinAngle = AnglesBetweenAligmentPoints(m3)
                                    Dim ListOfPointSelected As New List(Of Double)
                                    ListOfPointSelected.Add((m2))
                                    ListOfPointSelected.Add((DistanceFromProjectedPointToStation))
                                    ListOfPointSelected.Add(MinAngleIndex)
                                    ListOfPointSelected.Add(MinAngle)
                                    ControllersThatAreCloseToStartController.Add(ListOfPointSelected)
                                    BestOptionsOfAligments.Add(ModelService.StationSettings.StationOptions(m2))
                                End If
                            Next
                            ' The station is added even when no segment passed the angle
                            ' threshold, so it is not retried on later legs.
                            IndexOfAligmentConnectedToStartController.Add(m2)
                        End If
                    End If

                Next


            Next
            'test stations ok up there
            Dim ControllersThatCanBeUsed As New List(Of List(Of Double))


            'selection of stations
            For M1 = 0 To ControllersThatAreCloseToStartController.Count - 1
                ' Filters the records. A record is dropped if its angle exceeds the resource
                ' constant, or if its angle is within that constant and ClearCloseStations returns
                ' 2 against any other record also within it. The checks run only against other
                ' records, so a lone record is always kept.
                Dim TestQuestionMark As Boolean = True
                For M2 = 0 To ControllersThatAreCloseToStartController.Count - 1
                    If M1 <> M2 Then
                        If ControllersThatAreCloseToStartController(M1)(3) > BinaryResources.GetDouble(5) Then
                            TestQuestionMark = False
                            Exit For
                        Else
                            If ControllersThatAreCloseToStartController(M2)(3) <= BinaryResources.GetDouble(5) Then
                                If ClearCloseStations(ModelService.StationSettings.StationOptions(ControllersThatAreCloseToStartController(M1)(0)), ModelService.StationSettings.StationOptions(ControllersThatAreCloseToStartController(M2)(0)), ControllersThatAreCloseToStartController(M1)(3), ControllersThatAreCloseToStartController(M2)(3), BinaryResources.GetDouble(87)) = 2 Then
                                    TestQuestionMark = False
                                    Exit For
                                End If

                            End If
                        End If


                    End If
                Next
                If TestQuestionMark = True Then
                    ControllersThatCanBeUsed.Add(ControllersThatAreCloseToStartController(M1))
                End If
            Next
            ' Same exchange sort, ascending by perpendicular offset, copying all four fields on
            ' each swap.
            For M1 = 0 To ControllersThatCanBeUsed.Count - 1
                For M2 = M1 To ControllersThatCanBeUsed.Count - 1
                    If ControllersThatCanBeUsed(M1)(1) > ControllersThatCanBeUsed(M2)(1) Then
                        Dim ListToSwap As New List(Of Double)
                        ListToSwap.Add(ControllersThatCanBeUsed(M1)(0))
                        ListToSwap.Add(ControllersThatCanBeUsed(M1)(1))
                        ListToSwap.Add(ControllersThatCanBeUsed(M1)(2))
                        ListToSwap.Add(ControllersThatCanBeUsed(M1)(3))
                        ControllersThatCanBeUsed(M1) = ControllersThatCanBeUsed(M2)
                        ControllersThatCanBeUsed(M2) = ListToSwap
                    End If
                Next
            Next
            ' Marks the chosen segment of each surviving record olive, replacing the earlier gold
            ' mark.
            For M1 = 0 To ControllersThatCanBeUsed.Count - 1
                ModelService.StationSettings.StationOptions(ControllersThatCanBeUsed(M1)(0)).Segments(ControllersThatCanBeUsed(M1)(2)).MyColor = System.Drawing.Color.Olive
            Next

            Dim StartControllerIndexListID As Integer = 0
            Dim EndControllerIndexListID As Integer = 0
            If ((NewAligment.Points.Count) > 0) Then
                Dim MinWidthBetweenControllers As Double = ModelService.StationSettings.MinDistanceBetweenStations
                Dim MaxRadiusBetweenNearControllers As Double = ModelService.StationSettings.MaxDistanceBetweenStations


                ' GenerateStationsForGivenLine2 receives the full record list from the leg scan,
                ' the controller indices, and the model's minimum and maximum station spacing. The
                ' indices it returns point into that record list.
                Dim IndexesOfControllers As List(Of Integer) = GenerateStationsForGivenLine2(ModelService, ControllersThatAreCloseToStartController, StartControllerIndexRef, EndControllerIndexRef, MinWidthBetweenControllers, MaxRadiusBetweenNearControllers)

                ' When nothing fits, the call is retried once with the minimum spacing divided and
                ' the maximum multiplied by the same resource constant. For a factor above one
                ' this widens the allowed range at both ends; a second empty result leaves
                ' StationList empty.
                If IndexesOfControllers.Count = 0 Then
                    Dim MinWidthBetweenControllers2 As Double = MinWidthBetweenControllers / BinaryResources.GetDouble(11)
                    Dim MaxRadiusBetweenNearControllers2 As Double = BinaryResources.GetDouble(11) * MaxRadiusBetweenNearControllers
                    IndexesOfControllers = GenerateStationsForGivenLine2(ModelService, ControllersThatAreCloseToStartController, StartControllerIndexRef, EndControllerIndexRef, MinWidthBetweenControllers2, MaxRadiusBetweenNearControllers2)
                End If

                Dim StationList As New List(Of StationPlanning.StationCandidate)
                If (IndexesOfControllers.Count) <> 0 Then


                    For M1 = 0 To IndexesOfControllers.Count - 1
                        ' Negative entries are skipped. Each kept index yields a fresh candidate
                        ' holding only the record's chosen segment, with the segment, node and
                        ' obstacle cloned and the road reference shared. RoadRefs, Nodes and
                        ' Obstacles must be indexable in parallel with Segments.
                        If (IndexesOfControllers(M1) > -1) Then
                            Dim StationsBetween As New StationPlanning.StationCandidate
                            StationsBetween.Segments.Add(ModelService.StationSettings.StationOptions(ControllersThatAreCloseToStartController(IndexesOfControllers(M1))(0)).Segments((ControllersThatAreCloseToStartController(IndexesOfControllers(M1))(2))).Clone)
                            StationsBetween.RoadRefs.Add(ModelService.StationSettings.StationOptions(ControllersThatAreCloseToStartController(IndexesOfControllers(M1))(0)).RoadRefs((ControllersThatAreCloseToStartController(IndexesOfControllers(M1))(2))))
                            StationsBetween.Nodes.Add(ModelService.StationSettings.StationOptions(ControllersThatAreCloseToStartController(IndexesOfControllers(M1))(0)).Nodes((ControllersThatAreCloseToStartController(IndexesOfControllers(M1))(2))).Clone)
                            StationsBetween.Obstacles.Add(ModelService.StationSettings.StationOptions(ControllersThatAreCloseToStartController(IndexesOfControllers(M1))(0)).Obstacles((ControllersThatAreCloseToStartController(IndexesOfControllers(M1))(2))).Clone)
                            StationList.Add(StationsBetween)
                        End If
                    Next

                End If
                ' The cost is computed on a clone of the model's settings, whose start and end
                ' lists gain the two controllers and whose options are replaced by StationList, so
                ' only the generated stations are scored.
                Dim StationTotal As StationPlanning.StationSettings = ModelService.StationSettings.Clone
                ' This runs first with the same alignment, controllers and station list, so
                ' ReturnWeightedCost is evaluated after it.
                generatestationsforaligment(NewAligment, StartController, EndController, StationList)

                StationTotal.EndStations.Add(EndController)
                StationTotal.StartStations.Add(StartController)
                StationTotal.StationOptions = StationList

                Dim WCFornAligment As Double = StationPlanning.AlignmentOptimizer.ReturnWeightedCost(StationTotal, NewAligment, ModelService, True, True)


                NewAligment.MyColor = Color.Orange

                ' Name and TAG share the decoded prefix followed by NaligmentCount; for example, a
                ' count of 3 appends "3".
                NewAligment.Name = TextDecoder.Decode("", 61605) & CStr(NaligmentCount)
                NewAligment.TAG = TextDecoder.Decode("", 61605) & CStr(NaligmentCount)
                ' WC is written only inside this branch; otherwise the caller's value stays.
                WC = WCFornAligment

            End If


            ' Returns the same object the caller passed by reference, already modified.
            Return NewAligment
        End Function

    End Class
End Module
