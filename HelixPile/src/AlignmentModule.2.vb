Partial Module AlignmentModule

    Partial Public Class Alignment

        ''' <summary>
        ''' Re-places the stations after the reference alignment point ReferenceAlignIndex is moved
        ''' to (x0, y0), in three passes. PassingStations are shifted rigidly. ArcSegmentIndexes
        ''' stations are turned and scaled about their ArcNodes pivot. ArcStationIndices stations
        ''' are set at their LeadingLengths distance along the arc rebuilt through the new point.
        ''' The saved copies (PassingStations, MovedStations, ArcMovedStations) are only read, so
        ''' repeated calls start from the same source geometry. Results go only into Stations, and
        ''' the ByRef arguments are not changed.
        ''' </summary>
        Public Sub MoveStation(ByRef x0 As Double, ByRef y0 As Double, ByRef ReferenceAlignIndex As Integer)
            Dim P0, Pt, Ptc, Ptr, Pdt As Point
            ' Index i is read from PassingStations and PassingStationIndices together, so the two
            ' lists must be parallel. Each station moves by (x0 - Origin.X, y0 - Origin.Y): with
            ' Origin (10,0), PointOfRef (15,2) and new point (12,1), Ptc is (5,2) and the new
            ' reference point is (17,3).
            For i = 0 To Me.PassingStationIndices.Count - 1
                P0.X = x0
                P0.Y = y0
                Ptc.X = Me.PassingStations(i).PointOfRef.X - Me.Origin.X
                Ptc.Y = Me.PassingStations(i).PointOfRef.Y - Me.Origin.Y
                For j = 0 To Me.PassingStations(i).Points.Count - 1
                    ' Each member point is placed at the new reference point plus its saved offset
                    ' from the old one, so the station's shape is unchanged.
                    Me.Stations(Me.PassingStationIndices(i)).Points(j).Point.X = Ptc.X + x0 + Me.PassingStations(i).Points(j).Point.X - Me.PassingStations(i).PointOfRef.X
                    Me.Stations(Me.PassingStationIndices(i)).Points(j).Point.Y = Ptc.Y + y0 + Me.PassingStations(i).Points(j).Point.Y - Me.PassingStations(i).PointOfRef.Y
                Next
                Me.Stations(Me.PassingStationIndices(i)).PointOfRef.X = Ptc.X + x0
                Me.Stations(Me.PassingStationIndices(i)).PointOfRef.Y = Ptc.Y + y0

            Next

            ' ArcNodes(i), MovedStations(i) and ArcSegmentIndexes(i) are read as parallel lists.
            ' The pass applies only when the moved point or this node has Shape 1. "Or" evaluates
            ' both sides, so Points(ReferenceAlignIndex) must exist.
            For i = 0 To Me.ArcSegmentIndexes.Count - 1
                If Points(ReferenceAlignIndex).Shape = 1 Or Me.ArcNodes(i).Shape = 1 Then
                    Pt.X = Me.ArcNodes(i).Point.X
                    Pt.Y = Me.ArcNodes(i).Point.Y

                    ' P0 runs from the pivot to the old Origin and Ptc from the pivot to the new
                    ' point. Their length ratio r and angle difference theta define a turn and
                    ' scale about the pivot that carries Origin onto (x0, y0).
                    P0.X = Me.Origin.X - Pt.X
                    P0.Y = Me.Origin.Y - Pt.Y

                    Ptc.X = x0 - Pt.X
                    Ptc.Y = y0 - Pt.Y
                    Dim r0 = Math.Sqrt((P0.X ^ 2 + P0.Y ^ 2))
                    ' If Origin lies on the pivot, r0 is 0 and the Double division yields Infinity
                    ' or NaN rather than raising an error.
                    Dim r = Math.Sqrt((Ptc.X ^ 2 + Ptc.Y ^ 2)) / r0

                    Dim theta0 As Double = GeometryHelpers.ATan2(P0.Y, P0.X)
                    Dim theta As Double = GeometryHelpers.ATan2(Ptc.Y, Ptc.X) - theta0

                    ' The saved reference point is turned by theta and its distance from the pivot
                    ' is scaled by r. With r0 = 10 and |Ptc| = 20, r = 2, so a reference point 3
                    ' units from the pivot ends 6 units away.
                    Ptr.X = Me.MovedStations(i).PointOfRef.X - Pt.X
                    Ptr.Y = Me.MovedStations(i).PointOfRef.Y - Pt.Y


                    Dim theta1 As Double = GeometryHelpers.ATan2(Ptr.Y, Ptr.X)

                    theta1 += theta

                    Dim r1 = Math.Sqrt((Ptr.X ^ 2 + Ptr.Y ^ 2)) * r
                    Pdt.X = r1 * Math.Cos(theta1)
                    Pdt.Y = r1 * Math.Sin(theta1)

                    Me.Stations(Me.ArcSegmentIndexes(i)).PointOfRef.X = Pdt.X + Me.ArcNodes(i).Point.X
                    Me.Stations(Me.ArcSegmentIndexes(i)).PointOfRef.Y = Pdt.Y + Me.ArcNodes(i).Point.Y
                    ' Member points are turned by the same theta about the new reference point but
                    ' keep their unscaled distance r2. The station therefore rotates with the
                    ' segment without changing size.
                    For j = 0 To Me.Stations(Me.ArcSegmentIndexes(i)).Points.Count - 1
                        Ptr.X = Me.MovedStations(i).Points(j).Point.X - Me.MovedStations(i).PointOfRef.X
                        Ptr.Y = Me.MovedStations(i).Points(j).Point.Y - Me.MovedStations(i).PointOfRef.Y

                        Dim theta2 As Double = GeometryHelpers.ATan2(Ptr.Y, Ptr.X)
                        theta2 = theta2 + theta
                        Dim r2 = Math.Sqrt((Ptr.X ^ 2 + Ptr.Y ^ 2))
                        Pdt.X = r2 * Math.Cos(theta2) + Me.Stations(Me.ArcSegmentIndexes(i)).PointOfRef.X
                        Pdt.Y = r2 * Math.Sin(theta2) + Me.Stations(Me.ArcSegmentIndexes(i)).PointOfRef.Y
                        Me.Stations(Me.ArcSegmentIndexes(i)).Points(j).Point.X = Pdt.X
                        Me.Stations(Me.ArcSegmentIndexes(i)).Points(j).Point.Y = Pdt.Y
                    Next
                End If
            Next

            ' Each arc station is handled inside its own Try. Any exception, such as a neighbour
            ' index outside Points, leaves that station unmoved and goes on to the next.
            For i = 0 To Me.ArcStationIndices.Count - 1
                Try


                    ' This counts the Shape 1 points since the last Shape 0 point, up to and
                    ' including the moved point. The parity of that count decides which three
                    ' nodes define the arc.
                    Dim Lenght As Double = 0
                    For p = 0 To ReferenceAlignIndex
                        If Points(p).Shape = 1 Then
                            Lenght += 1
                        End If
                        If Points(p).Shape = 0 Then
                            Lenght = 0
                        End If
                    Next
                    ' Assigning Double to Integer rounds half to even, so the remainder can be 0,
                    ' 1 or -1. A count of 1 gives n = 0, remainder 1. A count of 3 gives 1.5,
                    ' which rounds to 2, remainder -1. A count of 5 gives 2.5, which rounds to 2,
                    ' remainder 1. That is why Case -1 exists.
                    Dim n As Integer = Lenght / 2
                    Lenght -= n * 2
                    Dim CenterLinePoints As New List(Of SlabReinforcement.SlabPoint)
                    Dim NewPoint As New SlabReinforcement.SlabPoint
                    NewPoint.X = x0
                    NewPoint.Y = y0
                    ' ArcPoints takes start, end, then the node the arc passes through. An even
                    ' count with a Shape 0 point starts the arc at the new point. An even count
                    ' with a Shape 1 point ends the arc there. Odd remainders make the new point
                    ' the through-node between its neighbours.
                    Select Case Lenght
                        Case 0
                            If Me.Points(ReferenceAlignIndex).Shape = 0 Then
                                CenterLinePoints = Alignment.ArcPoints(NewPoint, Me.Points(ReferenceAlignIndex + 2).Point, Me.Points(ReferenceAlignIndex + 1).Point, 1, Me.Multiplier)
                            ElseIf Me.Points(ReferenceAlignIndex).Shape = 1 Then
                                CenterLinePoints = Alignment.ArcPoints(Me.Points(ReferenceAlignIndex - 2).Point, NewPoint, Me.Points(ReferenceAlignIndex - 1).Point, 1, Me.Multiplier)
                            End If

                        Case -1
                            CenterLinePoints = Alignment.ArcPoints(Me.Points(ReferenceAlignIndex - 1).Point, Me.Points(ReferenceAlignIndex + 1).Point, NewPoint, 1, Me.Multiplier)

                        Case 1
                            CenterLinePoints = Alignment.ArcPoints(Me.Points(ReferenceAlignIndex - 1).Point, Me.Points(ReferenceAlignIndex + 1).Point, NewPoint, 1, Me.Multiplier)


                    End Select

                    ' insert point on curve
                    Dim D As Double = 0
                    ' The loop sums chord lengths along the rebuilt centreline and stops at the
                    ' first vertex where the total passes the station's stored distance D. If the
                    ' total never passes D, Index stays 0 and DD is the full length.
                    D = LeadingLengths.Item(i)
                    Dim DD As Double = 0
                    Dim Index As Integer = 0
                    For j = 1 To CenterLinePoints.Count - 1
                        DD += Math.Sqrt((CenterLinePoints.Item(j).X - CenterLinePoints.Item(j - 1).X) ^ 2 + (CenterLinePoints.Item(j).Y - CenterLinePoints.Item(j - 1).Y) ^ 2)
                        If DD > D Then
                            Index = j

                            Exit For
                        End If
                    Next
                    ' c1 is how far the running total overshoots D, or falls short of it when
                    ' Index is 0.
                    Dim c1 As Double = Math.Abs(D - DD)
                    Dim Alpha As Double = 0
                    Dim PdistUp As New Point
                    Dim Pcenter As New Point
                    ' When D is passed, the station is set back c1 from vertex Index, in the
                    ' direction from vertex Index+1 toward Index. This reads vertex Index+1, so if
                    ' Index is the last vertex the read raises and the Catch leaves the station
                    ' unmoved.
                    If Index > 0 Then
                        Alpha = GeometryHelpers.ATan2(CenterLinePoints.Item(Index).Y - CenterLinePoints.Item(Index + 1).Y, CenterLinePoints.Item(Index).X - CenterLinePoints.Item(Index + 1).X)
                        PdistUp.X = Me.ArcMovedStations(i).PointOfRef.X - CenterLinePoints.Item(Index).X
                        PdistUp.Y = Me.ArcMovedStations(i).PointOfRef.Y - CenterLinePoints.Item(Index).Y
                        Dim Beta As Double = GeometryHelpers.ATan2(PdistUp.Y, PdistUp.X)

                        Pcenter.X = c1 * Math.Cos(Alpha) + CenterLinePoints.Item(Index).X
                        Pcenter.Y = c1 * Math.Sin(Alpha) + CenterLinePoints.Item(Index).Y
                    Else
                        Alpha = GeometryHelpers.ATan2(CenterLinePoints.Item(Index + 1).Y - CenterLinePoints.Item(Index).Y, CenterLinePoints.Item(Index + 1).X - CenterLinePoints.Item(Index).X)
                        PdistUp.X = Me.ArcMovedStations(i).PointOfRef.X - CenterLinePoints.Item(Index).X
                        PdistUp.Y = Me.ArcMovedStations(i).PointOfRef.Y - CenterLinePoints.Item(Index).Y
                        Dim Beta As Double = GeometryHelpers.ATan2(PdistUp.Y, PdistUp.X)

                        Pcenter.X = c1 * Math.Cos(Alpha) + CenterLinePoints.Item(Index).X
                        Pcenter.Y = c1 * Math.Sin(Alpha) + CenterLinePoints.Item(Index).Y
                    End If


                    ' Each saved member offset keeps its length and has its angle increased by
                    ' Alpha - StationAngles(i), then is laid around Pcenter. PointOfRef is set
                    ' inside this loop, so a station with no points keeps its old reference point.
                    For j = 0 To Me.Stations(Me.ArcStationIndices(i)).Points.Count - 1
                        Ptr.X = Me.ArcMovedStations(i).Points(j).Point.X - Me.ArcMovedStations(i).PointOfRef.X
                        Ptr.Y = Me.ArcMovedStations(i).Points(j).Point.Y - Me.ArcMovedStations(i).PointOfRef.Y

                        Dim theta2 As Double = GeometryHelpers.ATan2(Ptr.Y, Ptr.X)
                        theta2 += Alpha - Me.StationAngles(i)
                        Dim r2 = Math.Sqrt((Ptr.X ^ 2 + Ptr.Y ^ 2))
                        Pdt.X = r2 * Math.Cos(theta2) + Pcenter.X
                        Pdt.Y = r2 * Math.Sin(theta2) + Pcenter.Y
                        Me.Stations(Me.ArcStationIndices(i)).Points(j).Point.X = Pdt.X
                        Me.Stations(Me.ArcStationIndices(i)).Points(j).Point.Y = Pdt.Y
                        Me.Stations(Me.ArcStationIndices(i)).PointOfRef.X = Pcenter.X
                        Me.Stations(Me.ArcStationIndices(i)).PointOfRef.Y = Pcenter.Y
                    Next
                Catch ex As Exception

                End Try
            Next

        End Sub
        ''' <summary>
        ''' Returns the plan (X, Y) distance as Object because no return type is declared. Points
        ''' (0,0) and (3,4) give 5.
        ''' </summary>
        Public Function DistanceBetween(P1 As SlabReinforcement.SlabPoint, P2 As SlabReinforcement.SlabPoint)
            Return Math.Sqrt((P1.X - P2.X) ^ 2 + (P1.Y - P2.Y) ^ 2)
        End Function
        '''<summary>
        '''__________________________DrawGround
        ''' ________________________________________________________________________________
        ''' ________________________________________________________________________________
        ''' </summary>
        ''' <param name="gr">__________________________Graphic: 
        ''' محیط گرافیکی ترسیم
        ''' Graphical Mode of Drawing</param>
        ''' <param name="MyPen">__________________________Pen: 
        ''' قلم گرافیکی جهت انجام فعالیت‌های گرافیکی
        ''' object to Drawing with this object </param>
        ''' <remarks>___________________________</remarks>
        Public Sub DrawGround(ByVal gr As Graphics, ByVal GraphSet As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer, ByVal MyPen As Pen)
            ' Draws a polyline with StationX across and Chainage down-screen, flipped through Ymax
            ' - value. Coordinates are rounded into Integer pixels. With fewer than two points
            ' nothing is drawn.
            Dim L As Integer
            If Points.Count > 1 Then
                '___________________________Previous Point
                Dim xp As Integer = x0 + (Points(0).StationX - GraphSet.Xmin) * GraphSet.XScale
                Dim yp As Integer = y0 + (GraphSet.Ymax - Points(0).Chainage) * GraphSet.YScale
                '___________________________Current Point
                Dim xc As Integer
                Dim yc As Integer
                '___________________________For Cycle For Line Drawing For Whole Object of Pg
                For L = 1 To Points.Count - 1
                    '___________________________Current Point
                    xc = x0 + (Points(L).StationX - GraphSet.Xmin) * GraphSet.XScale
                    yc = y0 + (GraphSet.Ymax - Points(L).Chainage) * GraphSet.YScale
                    '___________________________Draw A Line
                    gr.DrawLine(MyPen, xp, yp, xc, yc)
                    '___________________________Previous Point
                    xp = xc
                    yp = yc
                Next
            End If
        End Sub
        ''' <summary>
        ''' Plan view of the alignment: its path (arcs included) from the plan coordinates X, Y, in the plan's
        ''' convention (x0 + (X - Xmin) * XScale, y0 + (Ymax - Y) * YScale). The drawn line becomes the detection
        ''' outline that the plan's pick tests read. A station index of 0 or more marks that point.
        ''' </summary>
        Public Sub Draw(ByVal gr As Graphics, ByVal GraphSet As GraphDrawing2.GraphSettings, ByVal MyPen As Pen, ByVal SelectedPoint As Integer, ByRef x0 As Integer, ByRef y0 As Integer)
            ' The early exits leave Detection.Path and SecondaryBoundary.Path as they were from
            ' the last successful draw.
            If Points.Count < 2 Then Exit Sub
            Dim PathPoints As List(Of SlabReinforcement.SlabPoint) = GenereratePathPointList()
            If PathPoints.Count < 2 Then Exit Sub
            Dim Pixels(PathPoints.Count - 1) As Point
            For L As Integer = 0 To PathPoints.Count - 1
                ' Each path point is mapped with the same scale and Ymax flip used for the
                ' selected-point marker below, so the marker sits on the line.
                Pixels(L) = New Point(x0 + (PathPoints(L).X - GraphSet.Xmin) * GraphSet.XScale, y0 + (GraphSet.Ymax - PathPoints(L).Y) * GraphSet.YScale)
            Next
            gr.DrawLines(MyPen, Pixels)
            Detection.Path = New Drawing2D.GraphicsPath
            Detection.Path.AddLines(Pixels)
            ' Widening to at least 6 pixels gives thin pens a pickable band around the line.
            ' SecondaryBoundary receives its own clone, so later changes to one path do not affect
            ' the other.
            Detection.Path.Widen(New Pen(Color.Black, Math.Max(MyPen.Width, 6)))
            SecondaryBoundary.Path = CType(Detection.Path.Clone, Drawing2D.GraphicsPath)
            If SelectedPoint >= 0 AndAlso SelectedPoint < Points.Count Then
                Dim xs As Integer = x0 + (Points(SelectedPoint).Point.X - GraphSet.Xmin) * GraphSet.XScale
                Dim ys As Integer = y0 + (GraphSet.Ymax - Points(SelectedPoint).Point.Y) * GraphSet.YScale
                ' An 8 by 8 square is centred on the selected node.
                gr.DrawRectangle(MyPen, xs - 4, ys - 4, 8, 8)
            End If
        End Sub
        '''<summary>
        ''' تعیین نقاط روی محور مرکزی
        '''</summary>
        Public Function GenereratePathPointList() As List(Of SlabReinforcement.SlabPoint)
            ' Builds the plan centreline: straight nodes are copied, and a Shape 1 node is
            ' expanded into sampled arc points between its neighbours. A node is skipped when
            ' NodesMatchPlan finds it coincides with the last point added, so joins are not
            ' doubled. All added points are clones, so editing the list leaves Points untouched.
            Dim PointSet As New List(Of SlabReinforcement.SlabPoint)
            PointSet.Add(Me.Points.Item(0).Point.Clone)
            Dim i As Integer
            For i = 1 To Me.Points.Count - 1
                Dim PrePointSetCount As Integer = PointSet.Count - 1
                Select Case Me.Points(i).Shape
                    Case 0

                        If GeometryHelpers.NodesMatchPlan(PointSet(PrePointSetCount), Me.Points(i).Point, False) = False Then
                            PointSet.Add(Me.Points(i).Point.Clone)
                        End If
                    Case 1
                        ' Shape 1 with a following node builds the arc start Points(i-1), end
                        ' Points(i+1), through Points(i). Shapes [0,1,0] give P0, the arc samples
                        ' without their duplicate start, then P2.
                        If i < Me.Points.Count - 1 Then
                            If Me.Points(i).Shape = 1 Then
                                Try
                                    Dim PointSet1 As List(Of SlabReinforcement.SlabPoint) = ArcPoints(Me.Points(i - 1).Point.Clone, Me.Points(i + 1).Point.Clone, Me.Points(i).Point.Clone, Me.Points(i).Shape, Me.Multiplier)
                                    If GeometryHelpers.NodesMatchPlan(PointSet(PrePointSetCount), PointSet1(0), False) = True Then
                                        PointSet1.RemoveAt(0)
                                    End If
                                    PointSet.AddRange(PointSet1)
                                    PrePointSetCount = PointSet.Count - 1
                                    If GeometryHelpers.NodesMatchPlan(PointSet(PrePointSetCount), Me.Points(i + 1).Point, False) = False Then
                                        PointSet.Add(Me.Points(i + 1).Point.Clone)
                                    End If
                                    ' Changing the For variable is legal in VB. Together with Next
                                    ' it skips the arc's end node, which has already been added.
                                    i = i + 1
                                Catch ex As Exception
                                    ' If ArcPoints returns Nothing, for example with collinear
                                    ' nodes, PointSet1(0) raises and the through-node is added as
                                    ' a plain vertex instead.
                                    PointSet.Add(Me.Points(i).Point.Clone)
                                End Try
                            Else
                                PointSet.Add(Me.Points(i).Point.Clone)
                            End If
                        ElseIf Me.Points.Count - 1 > 1 Then

                            ' A Shape 1 last node, with at least three nodes, rebuilds the arc
                            ' from Points(i-2) to Points(i) through Points(i-1). Only the samples
                            ' after the through-node are appended, since the earlier half came
                            ' from the previous node.
                            Dim PointSet1 As List(Of SlabReinforcement.SlabPoint) = ArcPoints(Me.Points(i - 2).Point.Clone, Me.Points(i).Point.Clone, Me.Points(i - 1).Point.Clone, Me.Points(i).Shape, Me.Multiplier)
                            AddLimitedArchPoints(PointSet, PointSet1, Me.Points.Item(i - 1).Point)
                            PrePointSetCount = PointSet.Count - 1
                            If GeometryHelpers.NodesMatchPlan(PointSet(PrePointSetCount), Me.Points(i).Point, False) = False Then
                                PointSet.Add(Me.Points.Item(i).Point.Clone)
                            End If
                        Else
                            PointSet.Add(Me.Points(i).Point.Clone)
                        End If
                End Select
            Next
            Return PointSet
        End Function
        ''' <summary>
        ''' Appends to FullArc clones of the LimitedArc items that follow the first one matching
        ''' LimitNode in plan; nothing is appended when none matches. Output is never assigned, so
        ''' the result is Nothing and callers rely only on the change to FullArc.
        ''' </summary>
        Public Shared Function AddLimitedArchPoints(ByRef FullArc As List(Of SlabReinforcement.SlabPoint), ByRef LimitedArc As List(Of SlabReinforcement.SlabPoint), ByRef LimitNode As SlabReinforcement.SlabPoint)
            Dim Output As Object
            Dim BreakIndex As Integer = -1
            For i = 0 To LimitedArc.Count - 1
                If GeometryHelpers.NodesMatchPlan(LimitNode.Clone, LimitedArc.Item(i), False) = True Then
                    BreakIndex = i
                    Exit For
                End If
            Next

            If BreakIndex < 0 Then
            Else
                For i = BreakIndex + 1 To LimitedArc.Count - 1
                    FullArc.Add(LimitedArc.Item(i).Clone)
                Next
            End If

            Return Output
        End Function
        ''' <summary>
        ''' Builds a centreline without cloning, using the ArcNumber field to choose the arc start:
        ''' Points(i-1) for the first arc node, Points(i-2) after one. Coincidence is judged by
        ''' rounding X and Y to the digit count from BinaryResources.GetInt(18). The "And" tests
        ''' evaluate Points(i+1) even when Shape is not 1.
        ''' </summary>
        Public Function GenereratePathPointList_OLD() As List(Of SlabReinforcement.SlabPoint)
            Dim PointSet As New List(Of SlabReinforcement.SlabPoint)
            PointSet.Add(Me.Points.Item(0).Point)
            For i = 1 To Me.Points.Count - 1
                If Me.Points(i).Shape = 0 And Me.Points(i - 1).Shape = 1 And i < 2 = False Then
                    PointSet.Add(Me.Points(i).Point)
                    ArcNumber = 0
                ElseIf Me.Points(i).Shape = 0 Then
                    PointSet.Add(Me.Points(i).Point)
                    ArcNumber = 0
                ElseIf Me.Points(i).Shape = 1 And Me.Points(i + 1).Shape = 1 Then

                    If ArcNumber = 0 Then
                        Dim PointSet1 As List(Of SlabReinforcement.SlabPoint) = ArcPoints(Me.Points(i - 1).Point, Me.Points(i).Point, Me.Points(i + 1).Point, Me.Points(i).Shape, Multiplier)
                        If Math.Round(PointSet1.Item(0).X, BinaryResources.GetInt(18)) = Math.Round(PointSet.Item(PointSet.Count - 1).X, BinaryResources.GetInt(18)) AndAlso Math.Round(PointSet1.Item(0).Y, BinaryResources.GetInt(18)) = Math.Round(PointSet.Item(PointSet.Count - 1).Y, BinaryResources.GetInt(18)) Then
                            PointSet1.RemoveAt(0)
                        End If
                        PointSet.AddRange(PointSet1)
                        ArcNumber = 1
                    ElseIf ArcNumber = 1 Then
                        Dim PointSet1 As List(Of SlabReinforcement.SlabPoint) = ArcPoints(Me.Points(i - 2).Point, Me.Points(i).Point, Me.Points(i + 1).Point, Me.Points(i).Shape, Multiplier)
                        If Math.Round(PointSet1.Item(0).X, BinaryResources.GetInt(18)) = Math.Round(PointSet.Item(PointSet.Count - 1).X, BinaryResources.GetInt(18)) AndAlso Math.Round(PointSet1.Item(0).Y, BinaryResources.GetInt(18)) = Math.Round(PointSet.Item(PointSet.Count - 1).Y, BinaryResources.GetInt(18)) Then
                            PointSet1.RemoveAt(0)
                        End If
                        PointSet.AddRange(PointSet1)
                        ArcNumber = 1
                    ElseIf ArcNumber = 1 And Me.Points.Count - 1 = i Then
                        PointSet.Add(Me.Points(i).Point)
                        ArcNumber = 1
                    End If
                    ' Advancing i here plus Next skips the node after each arc node.
                    i += 1

                End If
            Next
            Return PointSet
        End Function
        '''<summary>
        ''' ________________________________________________________________________________
        '''</summary>
        '''<param name="P0">________________________________________________________________________________
        ''' نقطه آغاز برای یافتن مسیر
        ''' Begining Point to find a path
        ''' ________________________________________________________________________________
        ''' </param>
        Public Shared Function ArcPoints(ByRef P0 As SlabReinforcement.SlabPoint, ByRef p1 As SlabReinforcement.SlabPoint, ByRef p2 As SlabReinforcement.SlabPoint, ByRef NodeShape As Integer, ByRef Multiplier As Integer)
            ' Returns sampled points on the circle through P0, p1 and p2, starting at P0, ending
            ' at p1 and passing p2, with p2 inserted among the samples. With NodeShape other than
            ' 1 only P0 is returned. Z is interpolated linearly from P0.Z to p1.Z.
            Dim Output As Object
            Dim X0 As Double = P0.X
            Dim Y0 As Double = P0.Y
            Dim X1 As Double = p1.X
            Dim Y1 As Double = p1.Y
            Dim X2 As Double = p2.X
            Dim Y2 As Double = p2.Y
            Dim X As New List(Of Double)
            Dim Y As New List(Of Double)
            Dim PointSet As New List(Of SlabReinforcement.SlabPoint)
            If NodeShape = 1 Then
                ' Each pair of equations says the centre is equidistant from P0 and another point:
                ' A x + B y = E for p1, C x + D y = F for p2. They are solved by eliminating x,
                ' which divides by C.
                Dim A = 2 * (X0 - X1)
                Dim B = 2 * (Y0 - Y1)
                Dim C = 2 * (X0 - X2)
                Dim D = 2 * (Y0 - Y2)
                Dim E = ((X0 ^ 2 - X1 ^ 2) + (Y0 ^ 2 - Y1 ^ 2))
                Dim F = ((X0 ^ 2 - X2 ^ 2) + (Y0 ^ 2 - Y2 ^ 2))
                Dim Y_Center As Double = (E - A * F / C) / (B - A * D / C)
                Dim X_Center As Double = (F - D * Y_Center) / C
                Dim R As Double = Math.Sqrt((X0 - X_Center) ^ 2 + (Y0 - Y_Center) ^ 2)
                Y_Center = (E - A * F / C) / (B - A * D / C)
                X_Center = (F - D * Y_Center) / C
                ' Collinear points, or X0 = X2, give a NaN or Infinity radius, and the function
                ' returns Nothing.
                If Double.IsNaN(R) = True Or Double.IsInfinity(R) = True Then
                    X.Add((X0 + X1) / 2)
                    Y.Add((Y0 + Y1) / 2)
                    Return Nothing
                End If

                ' Angles are normalised to [0, 2π), so the checks that follow can compare them
                ' directly.
                Dim Teta0 = Math.Atan2(Y0 - Y_Center, X0 - X_Center)
                If Teta0 < 0 Then
                    Teta0 = Teta0 + 2 * Math.PI
                End If
                Dim Teta1 = Math.Atan2(Y1 - Y_Center, X1 - X_Center)
                If Teta1 < 0 Then
                    Teta1 = Teta1 + 2 * Math.PI
                End If
                Dim Teta2 = Math.Atan2(Y2 - Y_Center, X2 - X_Center)
                If Teta2 < 0 Then
                    Teta2 = Teta2 + 2 * Math.PI
                End If
                ' If p2's angle lies outside the span from Teta0 to Teta1, the arc goes the long
                ' way, 2π - |Teta1 - Teta0|. For Teta0 = 0, Teta1 = π/2, Teta2 = π: Dir = -1, so
                ' angles run from 0 down to -3π/2, passing π.
                If Teta2 > Math.Max(Teta1, Teta0) Or Teta2 < Math.Min(Teta1, Teta0) Then
                    ' The sample count grows with the swept angle and Multiplier and never falls
                    ' below the value from BinaryResources.GetDouble(94). Samples run j = 1 to n,
                    ' so P0 is not repeated and the last sample lands on p1's angle.
                    Dim n As Integer = Math.Max(BinaryResources.GetDouble(94), Math.Ceiling((2 * Math.PI - Math.Abs(Teta1 - Teta0)) / 2 / BinaryResources.GetDouble(1636) * BinaryResources.GetDouble(719) / BinaryResources.GetDouble(96) * Multiplier))
                    For j = 1 To n
                        Dim Dir As Double = 1
                        If Teta1 > Teta0 Then
                            Dir = -1
                        End If
                        Dim Teta As Double = Teta0 + Dir * j / n * (2 * Math.PI - Math.Abs(Teta1 - Teta0))
                        X.Add(X_Center + Math.Cos(Teta) * R)
                        Y.Add(Y_Center + Math.Sin(Teta) * R)
                    Next
                Else
                    Dim n As Integer = Math.Max(BinaryResources.GetDouble(94), Math.Ceiling(Math.Abs(Teta1 - Teta0) / 2 / BinaryResources.GetDouble(1636) * BinaryResources.GetDouble(719) / BinaryResources.GetDouble(96) * Multiplier))
                    For j = 1 To n
                        Dim Teta As Double = Teta0 + j / n * (Teta1 - Teta0)
                        X.Add(X_Center + Math.Cos(Teta) * R)
                        Y.Add(Y_Center + Math.Sin(Teta) * R)
                    Next
                End If
            End If


            Dim Dist_List As New List(Of Double)
            ' Dist_List(k) is the plan distance from PointSet(k) to p2. ms ends at the PointSet
            ' position with the smallest distance among those compared in the loop.
            Dim ms As Integer = -1
            PointSet.Add(P0.Clone)
            Dist_List.Add(GeometryHelpers.Node_DistancePlan(PointSet.Item(0), p2))
            Dim mdist As Double = Dist_List(0)
            ms = 0
            For i = 0 To X.Count - 1
                Dim Pt As New SlabReinforcement.SlabPoint
                If i = X.Count Then
                    Pt = p1.Clone
                Else
                    Pt.X = X(i)
                    Pt.Y = Y(i)

                End If
                ' The first sample takes P0.Z and the last takes p1.Z.
                Pt.Z = P0.Z + (p1.Z - P0.Z) * i / (X.Count - 1)
                Dist_List.Add(GeometryHelpers.Node_DistancePlan(Pt, p2))
                If ms < 0 Then
                    ms = 0
                    mdist = Dist_List(0)
                ElseIf Dist_List(i) < mdist Then
                    ms = i
                    mdist = Dist_List(i)
                End If
                PointSet.Add(Pt)
            Next

            ' p2 goes next to its nearest sample, on the side whose neighbour is closer. For
            ' distances [5,3,1,2,4] with ms = 2: dist1 = 4 and dist2 = 3, so ms becomes 3 and p2
            ' lands between entries 2 and 3.
            If ms > 0 Then
                Dim dist1 As Double = Dist_List(ms - 1) + Dist_List(ms)
                Dim dist2 As Double = Dist_List(ms) + Dist_List(ms + 1)
                If dist1 > dist2 Then
                    ms = ms + 1
                End If
                PointSet.Insert(ms, p2.Clone)
            End If
            Output = PointSet
            Return Output
        End Function
        ''' <summary>
        ''' Writes one element named str with an attribute pair from TextDecoder. Each alignment is
        ''' written inside it with its zero-based list position. A Nothing list still produces the
        ''' empty element, because the start and end tags are always paired.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef xmlWriter As System.Xml.XmlWriter, ByRef lst As List(Of Alignment), Optional ByRef str As String = "SubwayAlignmentList")
            xmlWriter.WriteStartElement(str)
            xmlWriter.WriteAttributeString(TextDecoder.Decode("Ú˝Èì", 62867), TextDecoder.Decode("–˜⁄", 58082))
            If Not lst Is Nothing Then
                Dim i As Integer = -1
                For Each itm In lst
                    i += 1
                    itm.WriteToXML(xmlWriter, i)
                Next
            End If
            xmlWriter.WriteEndElement()
        End Sub

    End Class


End Module
