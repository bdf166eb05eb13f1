Partial Module AlignmentModule
    Partial Public Class Alignment


        Public Function GetNodeAtStationX(ByRef StationX1 As Double) As SlabReinforcement.SlabPoint
            ' A negative station lies before the path start and a station past the last point's
            ' StationX lies beyond its end, so both return Nothing instead of extrapolating.
            If StationX1 < 0 Then
                Return Nothing
            End If
            Dim Istamax As Integer = Points.Count - 1
            If StationX1 > Points(Istamax).StationX Then
                Return Nothing
            End If
            ' The two lists are parallel, and GenerateXpos forces the last distance to equal the
            ' last StationX, so the end station of the alignment can be matched exactly.
            Dim pointline As List(Of SlabReinforcement.SlabPoint) = GenereratePathPointList()
            Dim XposList As List(Of Double) = GenerateXpos(pointline)
            Dim I As Integer

            For I = 0 To XposList.Count - 1
                ' Exact hits are checked first, with both values rounded to the same number of
                ' decimals read from BinaryResources. A clone is returned so that callers who edit
                ' the node do not change the path list.
                If Math.Round(XposList(I), BinaryResources.GetInt(15)) = Math.Round(StationX1, BinaryResources.GetInt(15)) Then
                    Return pointline(I).Clone
                End If
            Next

            For I = 1 To XposList.Count - 1
                If StationX1 < XposList(I) And StationX1 > XposList(I - 1) Then
                    Dim r As Double = StationX1 - XposList(I - 1)
                    Dim p As New SlabReinforcement.SlabPoint
                    Dim p1 As SlabReinforcement.SlabPoint = pointline(I - 1).Clone
                    Dim p2 As SlabReinforcement.SlabPoint = pointline(I).Clone
                    If GeometryHelpers.Find_NodeBetweenNodes3D(p1, p2, r, p, False) Then
                        Return p
                    End If
                End If
            Next

            ' Reached when Find_NodeBetweenNodes3D returns False for the bracketing segment.
            Return Nothing
        End Function


        ''' <summary>
        ''' Compares points in plan with NodesMatchPlan and returns the first match, so duplicate
        ''' points resolve to the lowest index. The result is -1 when Points is empty or nothing
        ''' matches.
        ''' </summary>
        Public Function GetMatchingExactNodePointIndex(ByRef p0 As SlabReinforcement.SlabPoint) As Integer
            If Points.Count = 0 Then Return -1
            For I = 0 To Points.Count - 1
                If GeometryHelpers.NodesMatchPlan(p0, Points(I).Point, False) Then
                    Return I
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Same first-match rule by station, rounding both values to a precision read from
        ''' BinaryResources. This relies on StationX having been set by SetStationXatPoints.
        ''' </summary>
        Public Function GetMatchingExactNodeIndexAtStationpos(ByRef StationX1 As Double) As Integer
            If Points.Count = 0 Then Return -1
            For I = 0 To Points.Count - 1
                If Math.Round(Points(I).StationX, BinaryResources.GetInt(16)) = Math.Round(StationX1, BinaryResources.GetInt(16)) Then
                    Return I
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Writes one straight grade from Xpos1 to XPos2. SlopeF is a fraction: Xpos1 100, XPos2
        ''' 150, start elevation 20 and SlopeF 0.02 give an end Z of 21 and SLOPE_PERCENT 2.
        ''' </summary>
        Sub SetOrAdjustElevationProfile(ByRef Xpos1 As Double, ByRef XPos2 As Double, ByRef ElevStarttPos As Double, ByRef SlopeF As Double)

            Dim returnmatchProfile1 As New List(Of PairItemModule.PairItemSelection)
            Dim returnmatchProfile2 As New List(Of PairItemModule.PairItemSelection)

            returnmatchProfile1 = FindMatchingVerticalProfile(Xpos1)
            returnmatchProfile2 = FindMatchingVerticalProfile(XPos2)


            ' When neither end lies on any line, a new one-line profile is appended. If only one
            ' end matches, or either end matches several lines, none of the branches runs and the
            ' profiles stay as they were.
            If returnmatchProfile1.Count = 0 And returnmatchProfile2.Count = 0 Then
                Dim vp As New VerticalAlignments.VerticalAlignment

                Dim VDEF As New VerticalAlignments.VerticalAlignmentLine
                VDEF.TYPE_Z = 0
                VDEF.END_PT_DEFINITION = 1
                VDEF.StartPoint.Station = Xpos1
                VDEF.StartPoint.POS.Z = ElevStarttPos
                VDEF.EndPoint.Station = XPos2
                VDEF.EndPoint.POS.Z = ElevStarttPos + (XPos2 - Xpos1) * SlopeF
                VDEF.SLOPE_PERCENT = SlopeF * 100
                vp.Lines.Add(VDEF)
                Me.VerticalProfiles.Add(vp)
                Return
            ElseIf returnmatchProfile1.Count = 1 And returnmatchProfile2.Count = 1 Then

                ' Both ends lie on the same line of the same profile, so that line's fields are
                ' rewritten rather than a new profile being added.
                If returnmatchProfile1(0).ItemId = returnmatchProfile2(0).ItemId And
                    returnmatchProfile1(0).StartValue = returnmatchProfile2(0).StartValue Then


                    Dim VDEF As VerticalAlignments.VerticalAlignmentLine = Me.VerticalProfiles(returnmatchProfile1(0).ItemId).Lines(returnmatchProfile1(0).StartValue)


                    VDEF.TYPE_Z = 0
                    VDEF.END_PT_DEFINITION = 1
                    VDEF.StartPoint.Station = Xpos1
                    VDEF.StartPoint.POS.Z = ElevStarttPos
                    VDEF.EndPoint.Station = XPos2
                    VDEF.EndPoint.POS.Z = ElevStarttPos + (XPos2 - Xpos1) * SlopeF
                    VDEF.SLOPE_PERCENT = SlopeF * 100

                Else

                    ' The ends fall on different lines, so the existing lines are left untouched
                    ' and a separate profile holding the new grade is appended.
                    Dim vp As New VerticalAlignments.VerticalAlignment
                    Dim VDEF As New VerticalAlignments.VerticalAlignmentLine
                    VDEF.TYPE_Z = 0
                    VDEF.END_PT_DEFINITION = 1
                    VDEF.StartPoint.Station = Xpos1
                    VDEF.StartPoint.POS.Z = ElevStarttPos
                    VDEF.EndPoint.Station = XPos2
                    VDEF.EndPoint.POS.Z = ElevStarttPos + (XPos2 - Xpos1) * SlopeF
                    VDEF.SLOPE_PERCENT = SlopeF * 100
                    vp.Lines.Add(VDEF)
                    Me.VerticalProfiles.Add(vp)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds profile lines through NodeList, one line per consecutive pair, taking their
        ''' stations from StationPoints1. The two lists must be parallel and StationPoints1 must not
        ''' be empty, because its first and last entries are read to find the matching profile.
        ''' </summary>
        Sub SetOrAdjustElevationProfileMoveDZ(ByRef StationPoints1 As List(Of Double),
                                              ByRef NodeList As List(Of SlabReinforcement.SlabPoint),
                                              ByRef DZ As Double)

            Dim returnmatchProfile1 As New List(Of PairItemModule.PairItemSelection)
            Dim returnmatchProfile2 As New List(Of PairItemModule.PairItemSelection)
            Dim N2 As Integer = StationPoints1.Count - 1
            Dim Xs1 As Double = StationPoints1(0)
            Dim Xs2 As Double = StationPoints1(N2)

            returnmatchProfile1 = FindMatchingVerticalProfile(Xs1)
            returnmatchProfile2 = FindMatchingVerticalProfile(Xs2)


            If returnmatchProfile1.Count = 0 And returnmatchProfile2.Count = 0 Then
                Dim vp As New VerticalAlignments.VerticalAlignment

                ' N nodes give N-1 lines, and each end position is a clone of the node. A single
                ' node gives a profile with no lines.
                For I = 0 To NodeList.Count - 2 Step 1

                    Dim VDEF As New VerticalAlignments.VerticalAlignmentLine
                    VDEF.TYPE_Z = 0
                    VDEF.END_PT_DEFINITION = 0
                    VDEF.StartPoint.Station = StationPoints1(I)
                    VDEF.StartPoint.POS = NodeList(I).Clone
                    VDEF.EndPoint.Station = StationPoints1(I + 1)
                    VDEF.EndPoint.POS = NodeList(I + 1).Clone
                    vp.Lines.Add(VDEF)
                Next


                Me.VerticalProfiles.Add(vp)
                Return
            ElseIf returnmatchProfile1.Count = 1 And returnmatchProfile2.Count = 1 Then

                If returnmatchProfile1(0).ItemId = returnmatchProfile2(0).ItemId And
                    returnmatchProfile1(0).StartValue = returnmatchProfile2(0).StartValue Then

                    Dim vp As VerticalAlignments.VerticalAlignment = Me.VerticalProfiles(returnmatchProfile1(0).ItemId)
                    vp.Lines.RemoveAt(returnmatchProfile1(0).StartValue)

                    For I = 0 To NodeList.Count - 2 Step 1

                        Dim VDEF As New VerticalAlignments.VerticalAlignmentLine
                        VDEF.TYPE_Z = 0
                        VDEF.END_PT_DEFINITION = 0
                        VDEF.StartPoint.Station = StationPoints1(I)
                        VDEF.StartPoint.POS = NodeList(I).Clone
                        VDEF.EndPoint.Station = StationPoints1(I + 1)
                        VDEF.EndPoint.POS = NodeList(I + 1).Clone
                        vp.Lines.Insert(returnmatchProfile1(0).StartValue + I, VDEF)
                    Next


                Else

                    Dim vp As New VerticalAlignments.VerticalAlignment

                    For I = 0 To NodeList.Count - 2 Step 1

                        Dim VDEF As New VerticalAlignments.VerticalAlignmentLine
                        VDEF.TYPE_Z = 0
                        VDEF.END_PT_DEFINITION = 0
                        VDEF.StartPoint.Station = StationPoints1(I)
                        VDEF.StartPoint.POS = NodeList(I).Clone
                        VDEF.EndPoint.Station = StationPoints1(I + 1)
                        VDEF.EndPoint.POS = NodeList(I + 1).Clone
                        vp.Lines.Add(VDEF)
                    Next

                    Me.VerticalProfiles.Add(vp)
                End If
            End If
        End Sub

        Function FindMatchingVerticalProfile(ByRef Xpos1 As Double) As List(Of PairItemModule.PairItemSelection)
            Dim OUT As New List(Of PairItemModule.PairItemSelection)
            If Me.VerticalProfiles.Count = 0 Then Return OUT
            Dim I As Integer = -1
            Dim J As Integer = -1
            For Each vp As VerticalAlignments.VerticalAlignment In Me.VerticalProfiles
                I += 1
                J = -1
                For Each vd As VerticalAlignments.VerticalAlignmentLine In vp.Lines
                    J += 1

                    If Xpos1 >= vd.StartPoint.Station = True And Xpos1 <= vd.EndPoint.Station = True Then
                        OUT.Add(New PairItemModule.PairItemSelection With {.ItemId = I, .StartValue = J})
                    End If
                Next
            Next
            Return OUT
        End Function

        ''' <summary>
        ''' Builds cumulative plan distances: 0 first, then the running sum of Node_DistancePlan for
        ''' each interior point. With three points 10 and 15 apart and a last StationX of 25, the
        ''' result is {0, 10, 25}. For two or more points the result has one entry per point; a
        ''' single point still yields two entries.
        ''' </summary>
        Function GenerateXpos(ByRef PointList As List(Of SlabReinforcement.SlabPoint)) As List(Of Double)
            Dim rz = New List(Of Double)
            rz.Add(0)
            For I = 1 To PointList.Count - 2
                rz.Add(rz(I - 1) + GeometryHelpers.Node_DistancePlan(PointList(I - 1), PointList(I)))
            Next
            ' The final entry comes from Points rather than PointList, so the length of the last
            ' path segment is taken from the stored station instead of being measured.
            rz.Add(Points(Points.Count - 1).StationX)
            Return rz
        End Function

        ''' <summary>
        ''' Copies the selected option groups from SOFO into every station: the area flag covers
        ''' ExcavateToCloseRock, MatchValues covers spacing and elevation mode, and MatchSupportType
        ''' covers embed and face.
        ''' </summary>
        Overloads Sub MatchBasicOptToAllStations(ByRef SOFO As Station, ByVal MatchValues As Boolean, ByVal MatchSupportType As Boolean, ByVal matchmatchAreaType As Boolean)

            If matchmatchAreaType = True Then
                For Each s In Stations
                    s.ExcavateToCloseRock = SOFO.ExcavateToCloseRock
                Next
            End If

            If MatchValues Then
                For Each s In Stations
                    s.SupportSpacing = SOFO.SupportSpacing
                    s.SupportElMode = SOFO.SupportElMode
                Next
            End If

            If MatchSupportType Then
                For Each s In Stations
                    s.WallEmbedUserRock = SOFO.WallEmbedUserRock
                    s.WallFace = SOFO.WallFace
                Next
            End If

        End Sub
        ''' <summary>
        ''' Plan length of the generated path as the sum of consecutive point distances. It is 0
        ''' when the list is Nothing or has fewer than two points.
        ''' </summary>
        Function GetLength() As Double

            Dim pl As List(Of SlabReinforcement.SlabPoint) = GenereratePathPointList()
            If pl Is Nothing Then Return 0

            If pl.Count <= 1 Then Return 0
            Dim OUTl As Double
            For I = 1 To pl.Count - 1
                OUTl += GeometryHelpers.Node_DistancePlan(pl(I - 1), pl(I))
            Next

            Return OUTl


        End Function

        ''' <summary>
        ''' Sums the construction section lengths. STATION_DEF 0 counts the whole alignment length,
        ''' and any other value counts STATION2 minus STATION1. TYPE 1 sections are scaled by a
        ''' factor read from BinaryResources. With a 500 alignment, one whole-length section and one
        ''' 100–160 section, and neither of TYPE 1, the total is 560.
        ''' </summary>
        Function GetTotalTunnelLength() As Double


            Dim TOTALEX As Double = GetLength()

            Dim OUTTE As Double
            For Each s As ConstructionSection In ConstructionSections

                Dim LL As Double
                Dim Ls As Double
                If s.STATION_DEF = 0 Then
                    Ls = TOTALEX
                Else
                    Ls = s.STATION2 - s.STATION1
                End If

                If s.TYPE = 1 Then
                    Ls *= BinaryResources.GetDouble(11)
                End If

                LL = Ls
                OUTTE += LL

            Next

            ' With no sections, or with sections that sum to zero, the plain alignment length is
            ' returned instead.
            If OUTTE = 0 Then OUTTE = TOTALEX

            Return OUTTE
        End Function


        ''' <summary>
        ''' Adds station area multiplied by an integer floor count. The unit depth and the minimum
        ''' depth come from BinaryResources, with a different pair used when UnitSystem is 0.
        ''' </summary>
        Function GetTotalStationAreaForAllFloors(ByRef AC1 As ProjectInfoHelper.ProjectInfo2) As Double

            Dim AREA1 As Double
            Dim UNINTDEPTH As Integer = BinaryResources.GetInt(19)
            Dim minDepth As Double = BinaryResources.GetDouble(113)

            If AC1.UnitSystem = 0 Then
                UNINTDEPTH = BinaryResources.GetInt(71)
                minDepth = BinaryResources.GetDouble(317)
            End If

            For Each s In Stations

                Dim S1 As Double = s.ReturnArea

                Dim sfd1 As Double = s.Depth
                ' A zero or negative depth is replaced by the minimum depth, so every station
                ' still counts its floors.
                If sfd1 <= 0 Then sfd1 = minDepth
                ' CInt rounds to the nearest integer, with halves going to even: a depth of 10 and
                ' a unit depth of 4 give 2.5, which becomes 2 floors.
                Dim nfloors_bystation As Integer = CInt(sfd1 / UNINTDEPTH)
                S1 *= (nfloors_bystation)
                AREA1 += S1

            Next

            Return AREA1
        End Function

        ''' <summary>
        ''' Replaces Points with the polyline vertices. Only whether a bulge is non-zero is kept, as
        ''' the shape flag; the bulge value itself is not stored. Stations are then recomputed for
        ''' the new points.
        ''' </summary>
        Sub GenerateFromSpolyline(ByRef myP As HelixPile.ObbeNia.sPolylineType)
            Points.Clear()
            For Each pl In myP.vertex
                Dim s As New AlignmentPoint

                s.Point.X = pl.x
                s.Point.Y = pl.y
                s.Point.Z = pl.z
                If pl.bulge <> 0 Then
                    s.Shape = AlignmentPoint.ShapeBulge
                Else
                    s.Shape = AlignmentPoint.ShapeStraight
                End If

                Points.Add(s)

            Next

            SetStationXatPoints()

        End Sub
        ''' <summary>
        ''' Rebuilds Points from the parallel X and Z arrays, giving every point the Y of the first
        ''' wall in AL1. Z must be at least as long as X, and a Nothing X leaves Points empty.
        ''' StationX is not recomputed here.
        ''' </summary>
        Sub SetFromLine2D(ByVal X() As Double, ByVal Z() As Double, ByRef AL1 As SummaryTableBuilder.DesignSection)
            Points.Clear()
            If X Is Nothing Then Return
            For I = 0 To X.GetUpperBound(0)
                Dim s As New AlignmentPoint
                s.Point.X = X(I)
                s.Point.Z = Z(I)
                s.Point.Y = AL1.Walls(0).MyWall.Y
                Points.Add(s)
            Next

        End Sub


        ''' <summary>
        ''' Lays out the entry grade at BuildingAngle from the first point, an arc of radius
        ''' CurveCircleR down to FloorLevelTransition, an optional flat zone, a sag arc of radius
        ''' CurveSagR and the exit grade at TargetElev ending at the last point. The lines with
        ''' TYPE_GENERAL 1 carry the radii.
        ''' </summary>
        Function SetVerticalAlignmentSectionsTypicalHDD(ByRef WallToCareDistance As Double, ByRef TargetElev As Double,
                                              ByRef LengthClear As Double, ByRef BuildingAngle As Double,
                                              ByRef CurveSagR As Double, ByRef CurveCircleR As Double,
                                              ByRef FloorLevelTransition As Double)


            Dim IPbuilding As New VerticalAlignments.VerticalAlignmentLine()
            Dim Tang2 As New VerticalAlignments.VerticalAlignmentLine(), Curve2 As New VerticalAlignments.VerticalAlignmentLine(), IPZone2 As New VerticalAlignments.VerticalAlignmentLine()
            Dim Tang3 As New VerticalAlignments.VerticalAlignmentLine()

            IPbuilding.TYPE_GENERAL = 0
            IPZone2.TYPE_GENERAL = 0
            Curve2.TYPE_GENERAL = 0
            Tang2.TYPE_GENERAL = 1
            Tang3.TYPE_GENERAL = 1

            Dim I2 As Integer = Points.Count - 1
            ' Stations must be current before the last point's StationX is read as the end of the
            ' layout.
            SetStationXatPoints()

            Dim PX2a As Double = Points(I2).StationX

            IPbuilding.StartPoint.Station = 0
            IPbuilding.StartPoint.POS.Z = Points(0).Point.Z
            ' The grade descends, so the slope is negative: a 45 degree BuildingAngle gives -100%.
            IPbuilding.SLOPE_PERCENT = -Math.Tan(GeometryHelpers.ToRadians(BuildingAngle)) * 100  '%
            IPbuilding.EndPoint.Station = LengthClear * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(BuildingAngle)))
            IPbuilding.EndPoint.POS.Z = IPbuilding.StartPoint.POS.Z - LengthClear * Math.Abs(Math.Sin(GeometryHelpers.ToRadians(BuildingAngle)))

            Tang2.StartPoint.Station = IPbuilding.EndPoint.Station
            Tang2.StartPoint.POS.Z = IPbuilding.EndPoint.POS.Z
            Tang2.SLOPE_PERCENT = IPbuilding.SLOPE_PERCENT
            Tang2.StartPoint.SLOPE_PERCENT = Tang2.SLOPE_PERCENT
            Tang2.EndPoint.POS.Z = FloorLevelTransition
            Tang2.EndPoint.Station = Tang2.StartPoint.Station + Math.Abs(CurveCircleR * Math.Cos(GeometryHelpers.ToRadians(BuildingAngle)))
            Tang2.EndPoint.SLOPE_PERCENT = 0
            Tang2.Radius = CurveCircleR


            Curve2.EndPoint.Station = PX2a
            Curve2.EndPoint.POS.Z = Points(I2).Point.Z
            Curve2.SLOPE_PERCENT = Math.Tan(GeometryHelpers.ToRadians(TargetElev)) * 100 '%
            Curve2.StartPoint.Station = PX2a - WallToCareDistance * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(TargetElev)))
            Curve2.StartPoint.POS.Z = Curve2.EndPoint.POS.Z - WallToCareDistance * Math.Abs(Math.Sin(GeometryHelpers.ToRadians(TargetElev)))

            Tang3.EndPoint.Station = Curve2.StartPoint.Station
            Tang3.EndPoint.POS.Z = Curve2.StartPoint.POS.Z
            Tang3.SLOPE_PERCENT = 0
            Tang3.StartPoint.Station = Tang3.EndPoint.Station - Math.Abs(CurveSagR * Math.Cos(GeometryHelpers.ToRadians(TargetElev)))
            Tang3.StartPoint.POS.Z = FloorLevelTransition
            Tang3.Radius = CurveSagR

            IPZone2.StartPoint.Station = Tang2.EndPoint.Station
            IPZone2.StartPoint.POS.Z = FloorLevelTransition
            IPZone2.EndPoint.Station = Tang3.StartPoint.Station
            IPZone2.EndPoint.POS.Z = FloorLevelTransition

            'FIND CURVE 1
            Dim Px21 As Double = IPbuilding.StartPoint.Station + (IPbuilding.StartPoint.POS.Z - FloorLevelTransition) / Math.Tan(GeometryHelpers.ToRadians(BuildingAngle))
            ' Px21 is the station where the entry grade reaches the floor level, found as the
            ' elevation drop divided by tan(angle). A start Z of 10, a floor of 4 and a 45 degree
            ' angle give 6. FindCircleCenterWithRadiusDK returns the arc center in Px1.
            Dim Px1 As System.Drawing.PointF
            Dim Px11 As New System.Drawing.PointF With {.X = 0, .Y = IPbuilding.StartPoint.POS.Z}
            Dim Px12 As New System.Drawing.PointF With {.X = Px21, .Y = FloorLevelTransition}
            GeometryHelpers.FindCircleCenterWithRadiusDK(Px11, Px12, New System.Drawing.PointF With {.X = Px21 * BinaryResources.GetDouble(85), .Y = FloorLevelTransition}, CurveCircleR, Px1)
            ' Tangent point of the entry arc: a center at X 20, a radius of 10 and a 30 degree
            ' angle give Xa1 = 20 - 0.5·10 = 15.
            Dim Xa1 As Double = Px1.X - Math.Sin(GeometryHelpers.ToRadians(BuildingAngle)) * CurveCircleR
            Dim Xf1 As Double = Px1.X


            ' The preliminary end station and elevation set earlier are replaced here so that the
            ' entry grade ends exactly at the arc tangent point Xa1.
            IPbuilding.StartPoint.Station = 0
            IPbuilding.EndPoint.POS.Z = IPbuilding.StartPoint.POS.Z - Xa1 * Math.Abs(Math.Tan(GeometryHelpers.ToRadians(BuildingAngle)))
            IPbuilding.EndPoint.Station = Xa1
            IPbuilding.StartPoint.SLOPE_PERCENT = IPbuilding.SLOPE_PERCENT
            IPbuilding.EndPoint.SLOPE_PERCENT = IPbuilding.SLOPE_PERCENT

            Tang2.SLOPE_PERCENT = IPbuilding.SLOPE_PERCENT
            Tang2.StartPoint.Station = Xa1
            Tang2.StartPoint.SLOPE_PERCENT = IPbuilding.SLOPE_PERCENT
            Tang2.StartPoint.POS.Z = IPbuilding.EndPoint.POS.Z
            Tang2.EndPoint.POS.Z = FloorLevelTransition
            Tang2.EndPoint.Station = Px1.X
            Tang2.Radius = CurveCircleR


            'find curve3
            Dim Px2 As System.Drawing.PointF
            ' Station where the exit grade, traced back from the last point, reaches the floor
            ' level. PX2a 100, an end Z of 8, a floor of 4 and 45 degrees give 96.
            Dim Px23 As Double = PX2a - (Curve2.EndPoint.POS.Z - FloorLevelTransition) / Math.Tan(GeometryHelpers.ToRadians(TargetElev))
            Dim Px21c1 As New System.Drawing.PointF With {.X = 0, .Y = FloorLevelTransition}
            Dim Px22c1 As New System.Drawing.PointF With {.X = Px23, .Y = FloorLevelTransition}
            GeometryHelpers.FindCircleCenterWithRadiusDK(Px21c1, Px22c1, New System.Drawing.PointF With {.X = PX2a, .Y = Points(I2).Point.Z}, CurveSagR, Px2)

            ' If the sag center falls before the start of the entry arc, the flat start of the sag
            ' is clamped to that start station. Both branches end the sag at center X + R·sin and
            ' center Y − R·cos, where it meets the exit grade.
            If Px2.X < Tang2.StartPoint.Station Then

                Dim Px23n As Double = Px2.X

                Tang3.SLOPE_PERCENT = 0
                Tang3.StartPoint.Station = Tang2.StartPoint.Station
                Tang3.StartPoint.POS.Z = FloorLevelTransition
                Tang3.Radius = CurveSagR
                Tang3.EndPoint.Station = Px23n + CurveSagR * Math.Sin(GeometryHelpers.ToRadians(TargetElev))
                Tang3.EndPoint.POS.Z = Px2.Y - CurveSagR * (Math.Cos(GeometryHelpers.ToRadians(TargetElev)))
                Tang3.StartPoint.SLOPE_PERCENT = 0
                Tang3.EndPoint.SLOPE_PERCENT = Curve2.SLOPE_PERCENT
            Else

                Dim Px23n As Double = Px2.X


                Tang3.SLOPE_PERCENT = 0
                Tang3.StartPoint.Station = Px2.X
                Tang3.StartPoint.POS.Z = FloorLevelTransition
                Tang3.Radius = CurveSagR
                Tang3.EndPoint.Station = Px23n + CurveSagR * Math.Sin(GeometryHelpers.ToRadians(TargetElev))
                Tang3.EndPoint.POS.Z = Px2.Y - CurveSagR * (Math.Cos(GeometryHelpers.ToRadians(TargetElev)))
                Tang3.StartPoint.SLOPE_PERCENT = 0
                Tang3.EndPoint.SLOPE_PERCENT = Curve2.SLOPE_PERCENT
            End If

            ' The exit grade starts where the sag ends, which keeps the profile continuous.
            Curve2.StartPoint.Station = Tang3.EndPoint.Station

            Curve2.StartPoint.POS.Z = Tang3.EndPoint.POS.Z


            'insert pt in between
            IPZone2.StartPoint.Station = Tang2.EndPoint.Station
            IPZone2.StartPoint.POS.Z = FloorLevelTransition
            IPZone2.EndPoint.Station = Tang3.StartPoint.Station
            IPZone2.EndPoint.POS.Z = FloorLevelTransition

            Dim Output As New List(Of VerticalAlignments.VerticalAlignmentLine)
            Output.Add(IPbuilding)
            Output.Add(Tang2)
            ' The flat zone is kept only when it has positive length; when the arcs touch or
            ' overlap, four lines are returned.
            If IPZone2.EndPoint.Station > IPZone2.StartPoint.Station Then Output.Add(IPZone2)
            Output.Add(Tang3)
            Output.Add(Curve2)
            Return Output
        End Function

        ''' <summary>
        ''' Lowest Z among the points, or 0 when Points is empty.
        ''' </summary>
        Function ReturnMinPointElevation() As Double

            If Me.Points.Count > 0 Then


                Dim pm As Double = Me.Points(0).Point.Z

                For I = 0 To Me.Points.Count - 1

                    pm = Math.Min(pm, Me.Points(I).Point.Z)
                Next

                Return pm
            Else
                Return 0.0
            End If


        End Function

        ''' <summary>
        ''' Scans stages 0 through jmax11 inclusive and returns the first one that StageManager
        ''' reports as active. The result is -1 when none is active or jmax11 is negative.
        ''' </summary>
        Function ReturnFirstActiveStage(ByRef jmax11 As Integer) As Integer


            For js = 0 To jmax11

                If Me.StageManager.IsActive(js) Then
                    Return js
                End If

            Next

            Return -1

        End Function
    End Class
End Module
