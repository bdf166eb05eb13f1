Imports DeepEx
Imports DevExpress.ClipboardSource.SpreadsheetML
Imports DevExpress.CodeParser
Imports DevExpress.XtraCharts.Native
Imports DevExpress.XtraPrinting.Native

Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Fills EntryPoints from the left band (AUTO_XLmin..AUTO_XLmax) and ExitPoints from the
        ''' right band (AUTO_XRmin..AUTO_XRmax), then cuts both to the same count. Returns False if
        ''' either list ends up empty or if any step throws. After a throw the lists may still hold
        ''' partly built contents, so callers must check the result before using them.
        ''' </summary>
        Public Function GenerateEntryExitPointsForSteepSurface(ByRef iNDG As Integer,
                                                               ByRef acad As SummaryTableBuilder.DesignSection,
                                                               ByRef AUTO_SDM As SlopeSearchSettings,
                                                               ByRef NumberOfPoints As Integer,
                                                               ByRef SoilProfileContoursElevation As CountryLookup.ProjectModel,
                                                               ByRef SnapShotXElevation() As Double,
                                                               ByRef SnapShotYElevation() As Double,
                                                               ByRef NumPointsAlongBoundary As Integer,
                                                               ByRef EntryPoints As List(Of NodeTools.Node),
                                                               ByRef ExitPoints As List(Of NodeTools.Node)) As Boolean
            Try
                EntryPoints.Clear()
                ExitPoints.Clear()

                ' Determine boundary conditions - use same logic as rectangular excavations
                Dim bLeftSteep As Boolean = HasVerticalOrSteepSurface(SnapShotXElevation, SnapShotYElevation, AUTO_SDM.AUTO_XLmin, AUTO_SDM.AUTO_XLmax, BinaryResources.GetDouble(373))
                ' Both sides use the same steepness threshold. Each side is sampled for
                ' NumPointsAlongBoundary + 1 points before the counts are matched.
                Dim bRightSteep As Boolean = HasVerticalOrSteepSurface(SnapShotXElevation, SnapShotYElevation, AUTO_SDM.AUTO_XRmin, AUTO_SDM.AUTO_XRmax, BinaryResources.GetDouble(373))

                ' Generate points along each boundary using appropriate logic
                If bLeftSteep Then
                    GeneratePointsAlongSteepBoundary(SnapShotXElevation, SnapShotYElevation, AUTO_SDM.AUTO_XLmin, AUTO_SDM.AUTO_XLmax, NumPointsAlongBoundary + 1, EntryPoints, iNDG, acad, SoilProfileContoursElevation)
                Else
                    GeneratePointsAlongNormalBoundary(AUTO_SDM.AUTO_XLmin, AUTO_SDM.AUTO_XLmax, NumPointsAlongBoundary + 1, EntryPoints, iNDG, acad, SoilProfileContoursElevation)
                End If

                If bRightSteep Then
                    GeneratePointsAlongSteepBoundary(SnapShotXElevation, SnapShotYElevation, AUTO_SDM.AUTO_XRmin, AUTO_SDM.AUTO_XRmax, NumPointsAlongBoundary + 1, ExitPoints, iNDG, acad, SoilProfileContoursElevation)
                Else
                    GeneratePointsAlongNormalBoundary(AUTO_SDM.AUTO_XRmin, AUTO_SDM.AUTO_XRmax, NumPointsAlongBoundary + 1, ExitPoints, iNDG, acad, SoilProfileContoursElevation)
                End If

                ' RUTHLESS SYNCHRONIZATION: Ensure both lists have exactly same count
                Dim MaximumValidNumberOfPoints As Integer = System.Math.Min(EntryPoints.Count, ExitPoints.Count)

                ' Trim both lists to the same length
                If EntryPoints.Count > MaximumValidNumberOfPoints Then
                    ' The cut is taken from the end of the list. On a steep side the list is
                    ' ordered by falling elevation, so the lowest points are dropped. On a normal
                    ' side it is ordered by rising X, so the points with the largest X are
                    ' dropped.
                    EntryPoints.RemoveRange(MaximumValidNumberOfPoints, EntryPoints.Count - MaximumValidNumberOfPoints)
                End If
                If ExitPoints.Count > MaximumValidNumberOfPoints Then
                    ExitPoints.RemoveRange(MaximumValidNumberOfPoints, ExitPoints.Count - MaximumValidNumberOfPoints)
                End If

                Return EntryPoints.Count > 0 AndAlso ExitPoints.Count > 0

            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Sub GeneratePointsAlongSteepBoundary(ByRef XValues() As Double, ByRef YValues() As Double,
                                                     ByVal XMin As Double, ByVal XMax As Double, ByVal NumPoints As Integer,
                                                     ByRef EntryPoints As List(Of NodeTools.Node), ByVal iNDG As Integer,
                                                     ByRef acad As SummaryTableBuilder.DesignSection, ByRef SoilProfileContoursElevation As CountryLookup.ProjectModel)
            EntryPoints.Clear()

            ' UNIT COMPATIBILITY: Get unit system for minimum elevation difference
            Dim MinHorizontalDistance As Double = BinaryResources.GetDouble(43)  ' Default for meters
            ' The threshold is an elevation gap in project units. A UnitSystem value above 1
            ' switches it to 1.0.
            If acad.ProjectInfo.UnitSystem > 1 Then
                MinHorizontalDistance = 1.0
            End If

            ' Step 1: Calculate maximum feasible surface length
            Dim SurfaceLength As Double = CalculateSurfaceLength(XValues, YValues, XMin, XMax)

            ' Step 2: Handle vertical boundary case
            If SurfaceLength < 1.0 Then ' For vertical boundaries, use boundary width
                ' A length under 1.0 means almost no sloped surface lies in the band. The X width
                ' (or the resource minimum) is used instead, so the sample distances do not all
                ' collapse to zero.
                SurfaceLength = System.Math.Max(BinaryResources.GetDouble(60), System.Math.Abs(XMax - XMin))
            End If

            ' Step 3: Find FIRST entry point (closest to XMin)
            Dim FirstEntry As GraphDrawing2.DataPoint
            FirstEntry = New GraphDrawing2.DataPoint()
            FirstEntry.X = XMin
            ' If the surface walk fails even for a distance of zero, the start point moves to the
            ' middle of the band, and every later sample starts from there.
            FirstEntry.Y = SurfaceCalculations.Y_SurfaceGeneral(iNDG, XMin, acad, SoilProfileContoursElevation)

            ' CRITICAL: For vertical boundaries (0 surface segments), use midpoint strategy
            If Not AUTO_MovePointAlongSurfaceLine(FirstEntry, XValues, YValues, 0.0) Then
                ' Vertical boundary - use MIDPOINT of boundary span
                FirstEntry.X = (XMin + XMax) / 2.0
                FirstEntry.Y = SurfaceCalculations.Y_SurfaceGeneral(iNDG, FirstEntry.X, acad, SoilProfileContoursElevation)
            End If

            ' Step 4: Generate entry points along surface with sufficient margin for swap-ins
            Dim AllValidSurfacePoints As New List(Of GraphDrawing2.DataPoint)
            ' Sampling more candidates than NumPoints leaves spares for the elevation filter below
            ' to reject.
            Dim ActualPointsCount As Integer = System.Math.Max(NumPoints * BinaryResources.GetInt(2), BinaryResources.GetInt(26))

            For i As Integer = 0 To ActualPointsCount - 1
                ' The sample distances run evenly from 0 to SurfaceLength, both ends included. For
                ' example, a length of 12 with 7 samples gives 0, 2, 4 and so on up to 12. The
                ' Max(1, ...) term avoids a division by zero when there is only one sample.
                Dim SurfaceDistance As Double = (SurfaceLength * i) / System.Math.Max(1, ActualPointsCount - 1)

                ' Create a copy for AUTO_MovePointAlongSurfaceLine to avoid ByRef conflicts
                Dim TempPoint As New GraphDrawing2.DataPoint()
                TempPoint.X = FirstEntry.X
                TempPoint.Y = FirstEntry.Y

                ' Move along the actual surface line
                If AUTO_MovePointAlongSurfaceLine(TempPoint, XValues, YValues, SurfaceDistance) Then
                    ' Successfully moved along surface - store point
                    AllValidSurfacePoints.Add(TempPoint)
                Else
                    ' If can't move along surface, interpolate
                    Dim LinearX As Double = XMin + ((XMax - XMin) * i) / System.Math.Max(1, ActualPointsCount - 1)
                    ' This fallback uses the same fraction i of the X band as the surface distance
                    ' does, so the points stay in step with the samples that could be moved.
                    Dim LinearY As Double = SurfaceCalculations.Y_SurfaceGeneral(iNDG, LinearX, acad, SoilProfileContoursElevation)

                    ' UNCONDITIONAL: No surface validation filtering
                    TempPoint.X = LinearX
                    TempPoint.Y = LinearY
                    AllValidSurfacePoints.Add(TempPoint)
                End If
            Next

            ' Step 5: Select final points ensuring minimum distance compliance
            If AllValidSurfacePoints.Count > 0 Then
                ' Always start with the first valid point
                Dim SelectedFinalPoints As New List(Of GraphDrawing2.DataPoint)
                SelectedFinalPoints.Add(AllValidSurfacePoints(0))

                ' Add subsequent points that satisfy minimum elevation difference requirement
                For i As Integer = 1 To AllValidSurfacePoints.Count - 1
                    ' The comparison is with the most recently kept point, not the previous
                    ' candidate. Several small steps in a row can therefore add up to an accepted
                    ' point.
                    Dim PreviousPoint As GraphDrawing2.DataPoint = SelectedFinalPoints(SelectedFinalPoints.Count - 1)
                    Dim CurrentPoint As GraphDrawing2.DataPoint = AllValidSurfacePoints(i)

                    ' Accept any point with sufficient elevation difference
                    If System.Math.Abs(CurrentPoint.Y - PreviousPoint.Y) >= MinHorizontalDistance Then
                        ' This is a greedy filter against the last kept point, using an elevation
                        ' gap rather than a horizontal one. With a gap of 1.0, the elevations 10,
                        ' 9.6, 8.9 and 8.5 keep only 10 and 8.9.
                        SelectedFinalPoints.Add(CurrentPoint)
                        If SelectedFinalPoints.Count >= NumPoints Then
                            Exit For  ' Stop when we have enough points
                        End If
                    End If
                Next

                ' Step 6: If insufficient points found, add remaining candidates
                If SelectedFinalPoints.Count < NumPoints Then
                    ' Get remaining candidate points not yet selected
                    Dim RemainingCandidates As New List(Of GraphDrawing2.DataPoint)
                    ' This loop scans every candidate, including those already rejected by the
                    ' elevation filter, so they can return as top-up points.
                    For i As Integer = 0 To AllValidSurfacePoints.Count - 1
                        Dim CandidatePoint As GraphDrawing2.DataPoint = AllValidSurfacePoints(i)
                        Dim AlreadySelected As Boolean = False

                        ' Check if already selected
                        For Each SelectedPoint In SelectedFinalPoints
                            ' A candidate counts as already chosen when both X and Y lie within
                            ' the tolerance of a chosen point. This stops the same point from
                            ' being added twice during the top-up.
                            If System.Math.Abs(SelectedPoint.X - CandidatePoint.X) < BinaryResources.GetDouble(241) And
                               System.Math.Abs(SelectedPoint.Y - CandidatePoint.Y) < BinaryResources.GetDouble(241) Then
                                AlreadySelected = True
                                Exit For
                            End If
                        Next

                        If Not AlreadySelected Then
                            RemainingCandidates.Add(CandidatePoint)
                        End If
                    Next

                    ' The leftover candidates are taken in rising X, so the top-up favours the
                    ' XMin end of the band.
                    RemainingCandidates.Sort(Function(p1, p2) p1.X.CompareTo(p2.X))

                    ' Select remaining points to achieve the required total count
                    For i As Integer = 0 To System.Math.Min(NumPoints - SelectedFinalPoints.Count - 1, RemainingCandidates.Count - 1)
                        SelectedFinalPoints.Add(RemainingCandidates(i))
                    Next
                End If

                ' UNCONDITIONAL: No surface validation below ground filtering
                For Each SelectedPoint As GraphDrawing2.DataPoint In SelectedFinalPoints
                    Dim ValidatedPoint As New NodeTools.Node(False)
                    ValidatedPoint.X = SelectedPoint.X
                    ValidatedPoint.Z = SelectedPoint.Y
                    EntryPoints.Add(ValidatedPoint)
                Next

                ' CRITICAL: Sort by elevation in descending order (highest elevation first)
                ' The smart selection logic expects Index 0 = highest elevation, decreasing as index increases
                EntryPoints.Sort(Function(n1, n2) n2.Z.CompareTo(n1.Z))

                ' If too many points, distribute the selection evenly
                If EntryPoints.Count > NumPoints Then
                    Dim LimitedPoints As New List(Of NodeTools.Node)
                    ' This thins the list to NumPoints evenly spaced indices and keeps the highest
                    ' and lowest points. For example, 10 points and NumPoints 4 give a step of 3
                    ' and indices 0, 3, 6 and 9. CInt rounds, so 8 points give indices 0, 2, 5 and
                    ' 7.
                    Dim DistributionStep As Double = (EntryPoints.Count - 1) / System.Math.Max(1, NumPoints - 1)

                    For i As Integer = 0 To NumPoints - 1
                        Dim SelectedIndex As Integer = CInt(i * DistributionStep)
                        SelectedIndex = System.Math.Max(0, System.Math.Min(SelectedIndex, EntryPoints.Count - 1))
                        LimitedPoints.Add(EntryPoints(SelectedIndex))
                    Next

                    EntryPoints.Clear()
                    EntryPoints.AddRange(LimitedPoints)
                End If
            End If

            ' Step 7: If no valid points found, use the first entry point
            If EntryPoints.Count = 0 Then
                ' Add exactly ONE fallback point for context boxes
                Dim FallbackPoint As New NodeTools.Node(False)
                ' This path is reached only when no candidates were sampled. It leaves exactly one
                ' point, so the caller still gets a non-empty list.
                FallbackPoint.X = FirstEntry.X
                FallbackPoint.Z = FirstEntry.Y
                EntryPoints.Add(FallbackPoint)
            End If
        End Sub

        ''' <summary>
        ''' Legacy steep boundary function preserved for backward compatibility
        ''' </summary>
        Private Sub GeneratePointsAlongSteepBoundary_Basic(ByRef XValues() As Double, ByRef YValues() As Double,
                                                     ByVal XMin As Double, ByVal XMax As Double, ByVal NumPoints As Integer,
                                                     ByRef EntryPoints As List(Of NodeTools.Node), ByVal iNDG As Integer,
                                                     ByRef acad As SummaryTableBuilder.DesignSection, ByRef SoilProfileContoursElevation As CountryLookup.ProjectModel)
            ' Unlike GeneratePointsAlongSteepBoundary, this version does no oversampling,
            ' elevation filtering, sorting or thinning. It returns exactly NumPoints points in
            ' surface-distance order.
            EntryPoints.Clear()

            Dim unitSystem As Integer = acad.ProjectInfo.UnitSystem

            ' Step 1: Calculate maximum feasible surface length
            Dim SurfaceLength As Double = CalculateSurfaceLength(XValues, YValues, XMin, XMax)

            ' Step 2: Handle vertical boundary case
            If SurfaceLength < 1.0 Then ' For vertical boundaries, use boundary width
                SurfaceLength = System.Math.Max(BinaryResources.GetDouble(60), System.Math.Abs(XMax - XMin))
            End If

            ' Step 3: Find FIRST entry point (closest to XMin)
            Dim FirstEntry As GraphDrawing2.DataPoint
            FirstEntry = New GraphDrawing2.DataPoint()
            FirstEntry.X = XMin
            FirstEntry.Y = SurfaceCalculations.Y_SurfaceGeneral(iNDG, XMin, acad, SoilProfileContoursElevation)

            ' CRITICAL: For vertical boundaries (0 surface segments), use midpoint strategy
            If Not AUTO_MovePointAlongSurfaceLine(FirstEntry, XValues, YValues, 0.0) Then
                ' Vertical boundary - use MIDPOINT of boundary span
                FirstEntry.X = (XMin + XMax) / 2.0
                FirstEntry.Y = SurfaceCalculations.Y_SurfaceGeneral(iNDG, FirstEntry.X, acad, SoilProfileContoursElevation)
            End If

            ' Step 4: Generate entry points along surface
            For i As Integer = 0 To NumPoints - 1
                Dim SurfaceDistance As Double = (SurfaceLength * i) / System.Math.Max(1, NumPoints - 1)

                ' Create a copy for AUTO_MovePointAlongSurfaceLine to avoid ByRef conflicts
                Dim TempPoint As New GraphDrawing2.DataPoint()
                TempPoint.X = FirstEntry.X
                TempPoint.Y = FirstEntry.Y

                ' Move along the actual surface line
                If AUTO_MovePointAlongSurfaceLine(TempPoint, XValues, YValues, SurfaceDistance) Then
                    ' Successfully moved along surface - store point
                    Dim ValidatedPoint As New NodeTools.Node(False)
                    ValidatedPoint.X = TempPoint.X
                    ValidatedPoint.Z = TempPoint.Y
                    EntryPoints.Add(ValidatedPoint)
                Else
                    ' If can't move along surface, interpolate
                    Dim LinearX As Double = XMin + ((XMax - XMin) * i) / System.Math.Max(1, NumPoints - 1)
                    Dim LinearY As Double = SurfaceCalculations.Y_SurfaceGeneral(iNDG, LinearX, acad, SoilProfileContoursElevation)

                    ' UNCONDITIONAL: No surface validation filtering
                    Dim FallbackPoint As New NodeTools.Node(False)
                    FallbackPoint.X = LinearX
                    FallbackPoint.Z = LinearY
                    EntryPoints.Add(FallbackPoint)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Calculates the total length of available surface within the specified range.
        ''' </summary>
        Private Function CalculateSurfaceLength(ByRef XValues() As Double, ByRef YValues() As Double,
                                                ByVal XMin As Double, ByVal XMax As Double) As Double
            Dim TotalLength As Double = 0.0

            For i As Integer = 1 To XValues.GetUpperBound(0)
                Dim X1 As Double = XValues(i - 1)
                Dim Y1 As Double = YValues(i - 1)
                Dim X2 As Double = XValues(i)
                Dim Y2 As Double = YValues(i)

                Dim SegmentMinX As Double = System.Math.Min(X1, X2)
                Dim SegmentMaxX As Double = System.Math.Max(X1, X2)

                ' Check if segment overlaps with our range
                If SegmentMaxX >= XMin And SegmentMinX <= XMax Then
                    ' Calculate segment length
                    Dim SegmentLength As Double = System.Math.Sqrt((X2 - X1) ^ 2.0 + (Y2 - Y1) ^ 2.0)

                    ' If segment is fully within range, add full length
                    If SegmentMinX >= XMin And SegmentMaxX <= XMax Then
                        TotalLength += SegmentLength
                    Else
                        ' Partial segment - add proportional length
                        Dim DeltaX As Double = System.Math.Abs(X2 - X1)
                        ' A near-vertical segment that lies only partly in the band adds nothing,
                        ' because its X overlap cannot be used as a ratio.
                        If DeltaX > BinaryResources.GetDouble(240) Then
                            Dim OverlapStart As Double = System.Math.Max(XMin, SegmentMinX)
                            Dim OverlapEnd As Double = System.Math.Min(XMax, SegmentMaxX)
                            ' Only the part of the segment inside the band is counted, in
                            ' proportion to its X overlap. For example, segment (0,0)-(4,3) has
                            ' length 5. With a band of 2..10 the overlap is 2/4, so 2.5 is added.
                            Dim OverlapRatio As Double = (OverlapEnd - OverlapStart) / DeltaX
                            TotalLength += SegmentLength * OverlapRatio
                        End If
                    End If
                End If
            Next

            Return TotalLength
        End Function

        ''' <summary>
        ''' Generates evenly spaced points for boundaries without steep surfaces.
        ''' </summary>
        Private Sub GeneratePointsAlongNormalBoundary(ByVal XMin As Double, ByVal XMax As Double, ByVal NumPoints As Integer,
                                                      ByRef EntryPoints As List(Of NodeTools.Node), ByVal iNDG As Integer,
                                                      ByRef acad As SummaryTableBuilder.DesignSection, ByRef SoilProfileContoursElevation As CountryLookup.ProjectModel)
            EntryPoints.Clear()

            For i As Integer = 0 To NumPoints - 1
                ' The points are evenly spaced and include both ends. For example, 0..10 with 5
                ' points gives 0, 2.5, 5, 7.5 and 10. NumPoints 1 gives XMin only, and 0 or less
                ' gives an empty list.
                Dim X As Double = XMin + ((XMax - XMin) * i) / System.Math.Max(1, NumPoints - 1)
                Dim Y As Double = SurfaceCalculations.Y_SurfaceGeneral(iNDG, X, acad, SoilProfileContoursElevation)

                Dim EntryPoint As New NodeTools.Node(False)
                EntryPoint.X = X
                EntryPoint.Z = Y
                EntryPoints.Add(EntryPoint)
            Next
        End Sub

        ''' <summary>
        ''' Finds the X-coordinate along a steep line where the slope is maximized.
        ''' </summary>
        Private Function FindSteepestXCoordinate(ByRef XValues() As Double, ByRef YValues() As Double,
                                                 ByVal XMin As Double, ByVal XMax As Double) As Double
            ' If no overlapping segment has any slope, the result stays at the middle of the
            ' range.
            Dim BestX As Double = (XMin + XMax) / 2.0  ' Default to midpoint
            Dim MaxSlope As Double = 0.0

            For i As Integer = 1 To XValues.GetUpperBound(0)
                Dim X1 As Double = XValues(i - 1)
                Dim Y1 As Double = YValues(i - 1)
                Dim X2 As Double = XValues(i)
                Dim Y2 As Double = YValues(i)

                ' Check if segment overlaps our X range
                If System.Math.Min(X1, X2) <= XMax And System.Math.Max(X1, X2) >= XMin Then
                    Dim DeltaX As Double = System.Math.Abs(X2 - X1)
                    Dim DeltaY As Double = System.Math.Abs(Y2 - Y1)

                    ' A near-vertical segment ends the search at once with its first X, even if a
                    ' steeper candidate was found earlier.
                    If DeltaX < BinaryResources.GetDouble(240) Then
                        BestX = X1
                        Exit For
                    End If

                    Dim SlopeRatio As Double = DeltaY / DeltaX

                    If SlopeRatio > MaxSlope Then
                        MaxSlope = SlopeRatio
                        BestX = (X1 + X2) / 2.0
                    End If
                End If
            Next

            Return BestX
        End Function

        ''' <summary>
        ''' Gets the maximum value for a specified range in an array.
        ''' </summary>
        Private Function GetMaxValueForRange(ByRef ValuesArray() As Double, ByVal StartFromIndex As Integer, ByVal EndAtIndex As Integer) As Double
            ' Bounds checking
            If StartFromIndex > EndAtIndex OrElse StartFromIndex < 0 OrElse EndAtIndex >= ValuesArray.Length Then
                ' An invalid or reversed index range returns a fixed value from the resource table
                ' instead of throwing. Both indices are inclusive.
                Return BinaryResources.GetDouble(85)
            End If

            Dim MaxValue As Double = ValuesArray(StartFromIndex)
            For i As Integer = StartFromIndex + 1 To EndAtIndex
                MaxValue = System.Math.Max(MaxValue, ValuesArray(i))
            Next
            Return MaxValue
        End Function

        ''' <summary>
        ''' The line runs from index 0 to NumPoints. Only the interior points 1..NumPoints-1 are
        ''' moved down, so both end points stay where they were placed.
        ''' </summary>
        Private Sub AdjustSurfaceForBelowWallsPreserveBoundary(ByRef XLine() As Double, ByRef YLine() As Double, ByVal NumPoints As Integer, ByVal iNDG As Integer, ByRef acad As SummaryTableBuilder.DesignSection)
            Dim SLOPE_PROTECTION As Double = 2.0  ' Prevent sharp angle creation

            ' UNIT COMPATIBILITY FIX: Scale SLOPE_PROTECTION based on project units
            If acad.ProjectInfo.UnitSystem > 1 Then
                SLOPE_PROTECTION = BinaryResources.GetDouble(17)
            End If

            For i As Integer = 0 To acad.GetNumberOfWalls()
                ' Walls that are not active at stage iNDG are skipped altogether.
                If acad.Walls(i).Stages(iNDG).fb Then  ' Wall is active
                    Dim WallX As Double = acad.Walls(i).MyWall.X
                    Dim WallBottomX As Double = acad.Walls(i).Stages(iNDG).RightSurface(0).X  ' Active wall bottom coordinate
                    Dim WallBottomElev As Double = acad.Walls(i).Stages(iNDG).WallBottomActive

                    ' Calculate affected region for this wall
                    Dim LeftBound As Double = System.Math.Min(WallX, WallBottomX)
                    Dim RightBound As Double = System.Math.Max(WallX, WallBottomX)
                    ' The affected strip runs between the wall X and its active bottom X, in
                    ' either order.
                    Dim CenterX As Double = (WallX + WallBottomX) / 2.0

                    ' Adjust interior points within wall region
                    For j As Integer = 1 To NumPoints - 1
                        If XLine(j) >= LeftBound And XLine(j) <= RightBound AndAlso
                           YLine(j) > WallBottomElev Then
                            ' The point goes to SLOPE_PROTECTION below the active wall bottom. The
                            ' project-bottom floor that follows is applied afterwards, so it takes
                            ' precedence over this offset.
                            YLine(j) = WallBottomElev - SLOPE_PROTECTION  ' Preserve minimum slope
                            ' CRITICAL: Don't elevate above project minimum depth
                            If acad.ProjectInfo.Bottom <> 0.0 Then
                                YLine(j) = System.Math.Max(YLine(j), acad.ProjectInfo.Bottom + 1.0)
                            End If
                        End If
                    Next

                    ' CENTERLINE FIX: Replace non-boundary closest point with exact wall center
                    Dim ClosestIndex As Integer = FindClosestNonBoundaryPointToWallCenter(XLine, NumPoints, CenterX)
                    ' This needs a valid interior index (FindClosestNonBoundaryPointToWallCenter
                    ' returns -1 when there is none). The point is moved only if it lies further
                    ' than the tolerance from the centre.
                    If ClosestIndex > 0 AndAlso ClosestIndex < NumPoints AndAlso Math.Abs(XLine(ClosestIndex) - CenterX) > BinaryResources.GetDouble(17) Then
                        ' Check if this creates a problematic sharp angle
                        Dim WouldCreateSharpAngle As Boolean = False

                        ' Check left neighbour
                        If ClosestIndex > 1 AndAlso CenterX <= XLine(ClosestIndex - 1) Then
                            ' The centre must fall strictly between the neighbouring X values.
                            ' Otherwise moving the point would put XLine out of X order.
                            WouldCreateSharpAngle = True
                        End If

                        ' Check right neighbour
                        If ClosestIndex < NumPoints - 1 AndAlso CenterX >= XLine(ClosestIndex + 1) Then
                            WouldCreateSharpAngle = True
                        End If

                        ' Check left boundary point
                        If ClosestIndex = 1 AndAlso CenterX <= XLine(0) Then
                            WouldCreateSharpAngle = True
                        End If

                        ' Check right boundary point
                        If ClosestIndex = NumPoints - 1 AndAlso CenterX >= XLine(NumPoints) Then
                            WouldCreateSharpAngle = True
                        End If

                        ' Only create centerline point if it doesn't create sharp angle
                        If Not WouldCreateSharpAngle Then
                            XLine(ClosestIndex) = CenterX
                            YLine(ClosestIndex) = WallBottomElev - SLOPE_PROTECTION
                            ' CRITICAL: Don't elevate above project minimum depth
                            If acad.ProjectInfo.Bottom <> 0.0 Then
                                YLine(ClosestIndex) = System.Math.Max(YLine(ClosestIndex), acad.ProjectInfo.Bottom + 1.0)
                            End If
                        End If
                    End If

                    ' TELEPORTATION FIX: Modify segments that cross wall boundaries
                    For j As Integer = BinaryResources.GetInt(3) To NumPoints - 1
                        ' Only points inside the wall strip and above the wall bottom are lowered.
                        ' The shared floor to the project bottom is applied after each one.
                        If DoesSegmentCrossWall(XLine(j - 1), YLine(j - 1), XLine(j), YLine(j), LeftBound, RightBound, WallBottomElev) Then
                            ' When a segment crosses the wall, adjust endpoints within the wall range that lie below the wall bottom
                            If (j - 1 > 0 AndAlso XLine(j - 1) >= LeftBound) And XLine(j - 1) <= RightBound And YLine(j - 1) > WallBottomElev Then
                                ' The j - 1 > 0 test keeps the left end point at index 0 fixed.
                                YLine(j - 1) = WallBottomElev - SLOPE_PROTECTION
                                ' CRITICAL: Don't elevate above project minimum depth
                                If acad.ProjectInfo.Bottom <> 0.0 Then
                                    YLine(j - 1) = System.Math.Max(YLine(j - 1), acad.ProjectInfo.Bottom + 1.0)
                                End If
                            End If

                            If XLine(j) >= LeftBound And XLine(j) <= RightBound And YLine(j) > WallBottomElev Then
                                YLine(j) = WallBottomElev - SLOPE_PROTECTION
                                ' CRITICAL: Don't elevate above project minimum depth
                                If acad.ProjectInfo.Bottom <> 0.0 Then
                                    YLine(j) = System.Math.Max(YLine(j), acad.ProjectInfo.Bottom + 1.0)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Finds the index of the closest non-boundary point to the specified X coordinate
        ''' </summary>
        Private Function FindClosestNonBoundaryPointToWallCenter(ByRef XLine() As Double, ByVal NumPoints As Integer, ByVal TargetX As Double) As Integer
            ' The result is -1 when NumPoints is below 2, because the loop then has no interior
            ' indices to check.
            Dim ClosestIdx As Integer = -1
            Dim MinDistance As Double = BinaryResources.GetDouble(202)  ' Large initial value

            ' Consider only interior points as candidates for centerline replacement
            For i As Integer = 1 To NumPoints - 1
                Dim Distance As Double = Math.Abs(XLine(i) - TargetX)
                If Distance < MinDistance Then
                    MinDistance = Distance
                    ClosestIdx = i
                End If
            Next

            ' The index counts only 1..NumPoints-1, so neither end point is ever chosen.
            Return ClosestIdx
        End Function

        ''' <summary>
        ''' This is the same column lowering and crossing adjustment as in
        ''' AdjustSurfaceForBelowWallsPreserveBoundary, but without the wall-centre point and
        ''' without scaling SLOPE_PROTECTION for UnitSystem.
        ''' </summary>
        Private Sub AdjustSurfaceForBelowWallsPreserveBoundary_SIMPLE(ByRef XLine() As Double, ByRef YLine() As Double, ByVal NumPoints As Integer, ByVal iNDG As Integer, ByRef acad As SummaryTableBuilder.DesignSection)
            Dim SLOPE_PROTECTION As Double = 2.0  ' Prevent sharp angle creation

            For i As Integer = 0 To acad.GetNumberOfWalls()
                If acad.Walls(i).Stages(iNDG).fb Then
                    Dim WallX As Double = acad.Walls(i).MyWall.X
                    Dim WallBottomX As Double = acad.Walls(i).Stages(iNDG).RightSurface(0).X
                    Dim WallBottomElev As Double = acad.Walls(i).Stages(iNDG).WallBottomActive

                    Dim LeftBound As Double = System.Math.Min(WallX, WallBottomX)
                    Dim RightBound As Double = System.Math.Max(WallX, WallBottomX)

                    ' SIMPLE VERSION: Just adjust points to preserve slope, no complex logic
                    For j As Integer = 1 To NumPoints - 1
                        If XLine(j) >= LeftBound And XLine(j) <= RightBound AndAlso
                           YLine(j) > WallBottomElev Then
                            YLine(j) = WallBottomElev - SLOPE_PROTECTION  ' Preserve minimum slope
                            If acad.ProjectInfo.Bottom <> 0.0 Then
                                YLine(j) = System.Math.Max(YLine(j), acad.ProjectInfo.Bottom + 1.0)
                            End If
                        End If
                    Next

                    ' ANTI-TELEPORTATION: Adjust endpoints of segments that cross walls instead of removing them
                    For j As Integer = BinaryResources.GetInt(3) To NumPoints - 1
                        If DoesSegmentCrossWall(XLine(j - 1), YLine(j - 1), XLine(j), YLine(j), LeftBound, RightBound, WallBottomElev) Then
                            If XLine(j - 1) >= LeftBound And XLine(j - 1) <= RightBound And YLine(j - 1) > WallBottomElev Then
                                YLine(j - 1) = WallBottomElev - SLOPE_PROTECTION
                                If acad.ProjectInfo.Bottom <> 0.0 Then
                                    YLine(j - 1) = System.Math.Max(YLine(j - 1), acad.ProjectInfo.Bottom + 1.0)
                                End If
                            End If

                            If XLine(j) >= LeftBound And XLine(j) <= RightBound And YLine(j) > WallBottomElev Then
                                YLine(j) = WallBottomElev - SLOPE_PROTECTION
                                If acad.ProjectInfo.Bottom <> 0.0 Then
                                    YLine(j) = System.Math.Max(YLine(j), acad.ProjectInfo.Bottom + 1.0)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' This covers interior points only, so both end points keep their elevations. It can only
        ''' lower a point, never raise it.
        ''' </summary>
        Private Sub ValidateAndFixGroundIntersectionsPreserveBoundary(ByRef XLine() As Double, ByRef YLine() As Double, ByVal NumPoints As Integer,
                                                     ByRef ProfX() As Double, ByRef ProfY() As Double, ByRef ProfSlope() As Double,
                                                     ByVal WallBottomElev As Double)
            ' Ensure all interior surface points are below ground (with proper clearance)
            For i As Integer = 1 To NumPoints - 1
                ' Pre-calculate safe elevation below ground
                Dim SafeElevation As Double = GetSafeElevationBelowGround(XLine(i), ProfX, ProfY, ProfSlope(i))

                ' Ensure it doesn't violate wall bottom constraint
                If WallBottomElev <> 0.0 Then
                    ' A WallBottomElev of 0.0 means no wall limit applies. Otherwise the ceiling
                    ' is never below 1.0 above the wall bottom.
                    SafeElevation = System.Math.Max(SafeElevation, WallBottomElev + 1.0)
                End If

                ' Move any surface point above the safe elevation
                YLine(i) = System.Math.Min(YLine(i), SafeElevation)
            Next
        End Sub

        ''' <summary>
        ''' This writes SlopeD(0..NumPoints), so SlopeD and XLine need NumPoints + 1 entries. The
        ''' depth is the base plus a position wave plus a steepness term, scaled by the boundary
        ''' factor, and then clamped.
        ''' </summary>
        Private Sub CalculateTerrainAwareDepths(ByRef XLine() As Double, ByRef SlopeD() As Double, ByVal NumPoints As Integer, ByVal iNDG As Integer,
                                               ByRef acad As SummaryTableBuilder.DesignSection, ByRef SoilProfileContoursElevation As CountryLookup.ProjectModel,
                                               ByRef ProfX() As Double, ByRef ProfY() As Double)
            ' Calculate natural depths based on terrain geometry at each X coordinate

            For i As Integer = 0 To NumPoints
                ' Get the actual ground elevation at this X coordinate
                Dim GroundElevation As Double = SurfaceCalculations.Y_SurfaceGeneral(iNDG, XLine(i), acad, SoilProfileContoursElevation)

                ' Calculate natural depth based on terrain features at this X coordinate
                Dim BaseDepth As Double = BinaryResources.GetDouble(43)  ' Standard excavation depth

                ' Factor 1: Position along excavation (avoid boundaries)
                ' Handle zero case to avoid division by zero
                Dim RelativePosition As Double
                If NumPoints = 0 Then
                    RelativePosition = 0.0
                Else
                    ' The value runs from 0 at the first point to 1 at the last, because the loop
                    ' includes NumPoints.
                    RelativePosition = i * 1.0 / NumPoints
                End If
                Dim PositionVariation As Double = BinaryResources.GetDouble(60) * System.Math.Sin(RelativePosition * BinaryResources.GetDouble(10))

                ' Factor 2: Terrain steepness at this location
                Dim LocalSteepness As Double = CalculateLocalTerrainSteepness(XLine(i), ProfX, ProfY)
                ' The square root makes gentle slopes count for more. For example, a steepness of
                ' 0.25 gives 0.5 before scaling.
                Dim TerrainInfluence As Double = System.Math.Sqrt(LocalSteepness) * BinaryResources.GetDouble(92)

                ' Factor 3: Distance from excavation boundaries
                Dim BoundaryInfluence As Double = CalculateBoundaryProximityReduction(i, NumPoints, XLine, ProfY)

                ' Combine all factors to create natural depth
                Dim NaturalDepth As Double = (BaseDepth + PositionVariation + TerrainInfluence) * BoundaryInfluence

                ' Add safety constraints
                NaturalDepth = System.Math.Min(NaturalDepth, BinaryResources.GetDouble(96))  ' Max depth

                ' ENHANCED: Check bottom constraint and apply immediately if exceeded
                If acad.ProjectInfo.Bottom <> 0.0 Then
                    ' This keeps the surface at least 1.0 above the project bottom. For example,
                    ' ground 15 with bottom 5 caps the depth at 9.
                    Dim MaxAllowableDepth As Double = GroundElevation - acad.ProjectInfo.Bottom - 1.0
                    If MaxAllowableDepth > 0.0 Then
                        ' Project bottom is below this ground point - apply constraint immediately
                        NaturalDepth = System.Math.Min(NaturalDepth, MaxAllowableDepth)
                    Else
                        ' Project bottom is above this ground point - minimize depth
                        NaturalDepth = 1.0
                    End If
                End If

                ' The 2.0 floor is applied last, so it overrides both the bottom cap and the 1.0
                ' set above. For example, ground 10 with bottom 9 gives 0 allowable, then 1.0, and
                ' finally 2.0.
                NaturalDepth = System.Math.Max(NaturalDepth, 2.0)    ' Min depth

                SlopeD(i) = NaturalDepth
            Next
        End Sub

        ''' <summary>
        ''' The ratio forms a triangle that is 0 at both ends and 1 in the middle. For example, with
        ''' NumPoints 10, i = 2 and i = 8 both give 0.4, and i = 5 gives 1.0. The XLine and YLine
        ''' arguments are not read.
        ''' </summary>
        Private Function CalculateBoundaryProximityReduction(ByVal i As Integer, ByVal NumPoints As Integer, ByRef XLine() As Double, ByRef YLine() As Double) As Double
            ' Reduce depth near boundaries to preserve boundary geometry
            If NumPoints <= BinaryResources.GetInt(3) Then Return 1.0

            Dim PositionRatio As Double
            If i <= NumPoints / 2.0 Then
                PositionRatio = i * 2.0 / NumPoints  ' First half
            Else
                PositionRatio = (NumPoints - i) * 2.0 / NumPoints  ' Second half
            End If

            Return BinaryResources.GetDouble(22) + (BinaryResources.GetDouble(111) * PositionRatio)
        End Function

        ''' <summary>
        ''' Takes the steepest |dy/dx| among segments whose midpoint lies within SearchRange of X,
        ''' then halves it and caps the result at 1.0. A slope of 0.5 gives 0.25, and 2:1 or steeper
        ''' gives 1.0. Any near-vertical segment in range returns 1.0 immediately.
        ''' </summary>
        Private Function CalculateLocalTerrainSteepness(ByVal X As Double, ByRef ProfX() As Double, ByRef ProfY() As Double) As Double
            ' Calculate terrain slope/steepness at given X coordinate
            Dim MaxSlope As Double = 0.0

            Dim SearchRange As Double = BinaryResources.GetDouble(97) ' Radius to search for terrain variations

            For i As Integer = 1 To ProfX.GetUpperBound(0)
                Dim SegX1 As Double = ProfX(i - 1)
                Dim SegY1 As Double = ProfY(i - 1)
                Dim SegX2 As Double = ProfX(i)
                Dim SegY2 As Double = ProfY(i)

                ' Check if this segment is near our X coordinate
                Dim SegMidX As Double = (SegX1 + SegX2) / 2.0
                If System.Math.Abs(SegMidX - X) <= SearchRange Then
                    Dim DeltaX As Double = System.Math.Abs(SegX2 - SegX1)
                    Dim DeltaY As Double = System.Math.Abs(SegY2 - SegY1)

                    If DeltaX > BinaryResources.GetDouble(240) Then  ' Avoid division by zero
                        Dim SlopeRatio As Double = DeltaY / DeltaX
                        MaxSlope = System.Math.Max(MaxSlope, SlopeRatio)
                    Else
                        ' Very steep or vertical terrain
                        Return 1.0
                    End If
                End If
            Next

            ' Normalize slope factor
            Return System.Math.Min(MaxSlope / 2.0, 1.0)
        End Function


        ''' <summary>
        ''' The outputs come in the order Y centre, then X centre, then radius. Both centre outputs
        ''' are ByRef Doubles, so swapped arguments would compile without any error.
        ''' </summary>
        Private Sub GenerateAdaptiveCircularArcParameters(ByVal XCriticalPoint As Double, ByVal YCriticalPoint As Double,
                                                     ByVal WallBottomXCoordinate As Double, ByVal WallBottomYCoordinate As Double,
                                                     ByRef YArcCenterCoordinate As Double, ByRef XArcCenterCoordinate As Double,
                                                     ByRef ArcRadiusValue As Double, ByVal MinimumArcRadius As Double)
            ' Generate adaptive circular arc parameters with configurable minimum radius

            Dim DeltaX As Double = WallBottomXCoordinate - XCriticalPoint
            Dim DeltaY As Double = WallBottomYCoordinate - YCriticalPoint

            ' Handle vertical line case (DeltaX ≈ 0)
            If System.Math.Abs(DeltaX) < BinaryResources.GetDouble(240) Then
                ' For vertical lines, use midpoint X and extend Y upward significantly

                XArcCenterCoordinate = (XCriticalPoint + WallBottomXCoordinate) / 2.0
                ' When DeltaX is near zero, the general X formula would divide by almost nothing.
                ' The centre is therefore put at the mid X and lifted by the height difference
                ' plus MinimumArcRadius, and the radius is measured to the critical point.
                YArcCenterCoordinate = System.Math.Max(YCriticalPoint, WallBottomYCoordinate) +
                          System.Math.Abs(DeltaY) * BinaryResources.GetDouble(17) + MinimumArcRadius
                ArcRadiusValue = System.Math.Sqrt((XArcCenterCoordinate - XCriticalPoint) ^ 2.0 + (YArcCenterCoordinate - YCriticalPoint) ^ 2.0)
                Return
            End If

            ' For steep lines, use stronger arc design to ensure adequate clearance
            ' Scale the arc height based on available space and minimum radius requirement
            Dim ArcHeightMultiplier As Double = System.Math.Max(BinaryResources.GetDouble(17), MinimumArcRadius / BinaryResources.GetDouble(97))
            ' The centre is set above the higher of the two points, and X is then solved so that
            ' both points lie at the same distance from it. For example, critical point (0,0),
            ' wall bottom (4,0) and centre Y 3 give X = 16/8 = 2 and a radius of sqrt(4+9), about
            ' 3.61.
            YArcCenterCoordinate = System.Math.Max(YCriticalPoint, WallBottomYCoordinate) +
                      ArcHeightMultiplier * System.Math.Abs(DeltaY) + MinimumArcRadius

            ' Calculate X coordinate so that the arc passes through both points
            XArcCenterCoordinate = (WallBottomXCoordinate ^ 2.0 - 2.0 * YArcCenterCoordinate * WallBottomYCoordinate +
                                WallBottomYCoordinate ^ 2.0 - XCriticalPoint ^ 2.0 + 2.0 * YArcCenterCoordinate * YCriticalPoint -
                                YCriticalPoint ^ 2.0) / (2.0 * DeltaX)

            ' Calculate radius
            ArcRadiusValue = System.Math.Sqrt((XArcCenterCoordinate - XCriticalPoint) ^ 2.0 + (YArcCenterCoordinate - YCriticalPoint) ^ 2.0)
        End Sub

        ''' <summary>
        ''' Returns True as soon as the point lies above, or less than 1.0 below, the ground on any
        ''' segment that covers TestX. A near-vertical segment is judged against its lower end.
        ''' </summary>
        Private Function IsPointBelowGroundSegments(ByVal TestX As Double, ByVal TestY As Double, ByRef ProfX() As Double, ByRef ProfY() As Double) As Boolean
            ' Check the point (TestX, TestY) against the ground surface
            ' Ground points are (ProfX(i), ProfY(i)) connected by line segments

            For i As Integer = 1 To ProfX.GetUpperBound(0)
                Dim GroundX As Double = ProfX(i - 1)
                Dim GroundY As Double = ProfY(i - 1)
                Dim NextGroundX As Double = ProfX(i)
                Dim NextGroundY As Double = ProfY(i)

                ' Check if TestX is within this segment's range
                If (TestX >= System.Math.Min(GroundX, NextGroundX) And
                    TestX <= System.Math.Max(GroundX, NextGroundX)) Then

                    ' Find ground elevation at TestX using linear interpolation
                    Dim GroundAtTestX As Double

                    If System.Math.Abs(NextGroundX - GroundX) < BinaryResources.GetDouble(240) Then
                        ' Vertical ground line - use minimum elevation
                        GroundAtTestX = System.Math.Min(GroundY, NextGroundY)
                    Else
                        ' Linear interpolation
                        Dim Ratio As Double = (TestX - GroundX) / (NextGroundX - GroundX)
                        GroundAtTestX = GroundY + Ratio * (NextGroundY - GroundY)
                    End If

                    ' Compare the test point with the ground elevation
                    If TestY >= GroundAtTestX - 1.0 Then
                        Return True
                    End If
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Returns the lowest ground elevation from every profile segment within SearchRadius of
        ''' XCoordinate, minus SurfaceSlope. Each interpolation is clamped to its own segment, so a
        ''' nearby segment that does not cover X contributes its nearer end.
        ''' </summary>
        Private Function GetSafeElevationBelowGround(ByVal XCoordinate As Double, ByRef ProfX() As Double, ByRef ProfY() As Double, ByVal SurfaceSlope As Double) As Double
            ' Get a safe elevation that's guaranteed to be below the ground surface
            ' Uses conservative approach: finds the lowest ground elevation in the vicinity

            Dim SafeElevation As Double = BinaryResources.GetDouble(202) ' Start with very high value
            Dim SearchRadius As Double = BinaryResources.GetDouble(60)  ' Search distance around each segment

            For i As Integer = 1 To ProfX.GetUpperBound(0)
                Dim GroundX As Double = ProfX(i - 1)
                Dim GroundY As Double = ProfY(i - 1)
                Dim NextGroundX As Double = ProfX(i)
                Dim NextGroundY As Double = ProfY(i)

                ' Check if XCoordinate is within search range of this segment
                If (XCoordinate >= System.Math.Min(GroundX, NextGroundX) - SearchRadius And
                    XCoordinate <= System.Math.Max(GroundX, NextGroundX) + SearchRadius) Then

                    ' Find ground elevation at or near XCoordinate
                    If System.Math.Abs(NextGroundX - GroundX) < BinaryResources.GetDouble(240) Then
                        ' Vertical or nearly vertical ground line
                        SafeElevation = System.Math.Min(SafeElevation, System.Math.Min(GroundY, NextGroundY))
                    Else
                        ' Interpolate along the segment, clamped to its ends
                        Dim Ratio As Double = System.Math.Max(0.0, System.Math.Min(1.0, (XCoordinate - GroundX) / (NextGroundX - GroundX)))
                        Dim InterpolatedElevation As Double = GroundY + Ratio * (NextGroundY - GroundY)
                        SafeElevation = System.Math.Min(SafeElevation, InterpolatedElevation)
                    End If
                End If
            Next

            ' If we didn't find safe elevation, use emergency fallback
            If SafeElevation = BinaryResources.GetDouble(202) Then
                ' If no segment lies within reach, the base becomes 0.0 and the result is
                ' -SurfaceSlope.
                SafeElevation = 0.0
            End If

            Return SafeElevation - SurfaceSlope
        End Function

        ''' <summary>
        ''' This is a coarse box test. Any X overlap with a profile segment counts as long as the
        ''' higher end of the segment is no more than 2.0 below that ground segment's lower end. It
        ''' can report True without a real crossing.
        ''' </summary>
        Private Function DoesSegmentIntersectGround(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByRef ProfX() As Double, ByRef ProfY() As Double) As Boolean
            ' Check if a line segment from (X1,Y1) to (X2,Y2) intersects any terrain boundary
            Dim SegMinX As Double = System.Math.Min(X1, X2)
            Dim SegMaxX As Double = System.Math.Max(X1, X2)
            Dim SegMaxY As Double = System.Math.Max(Y1, Y2)

            ' Check against each terrain segment
            For i As Integer = 1 To ProfX.GetUpperBound(0)
                Dim GroundX1 As Double = ProfX(i - 1)
                Dim GroundY1 As Double = ProfY(i - 1)
                Dim GroundX2 As Double = ProfX(i)
                Dim GroundY2 As Double = ProfY(i)

                Dim GroundMinX As Double = System.Math.Min(GroundX1, GroundX2)
                Dim GroundMaxX As Double = System.Math.Max(GroundX1, GroundX2)
                Dim GroundMinY As Double = System.Math.Min(GroundY1, GroundY2)

                ' Check for overlap in X and intersection in Y
                ' Any X overlap with sufficient Y proximity counts as intersection
                If SegMaxX >= GroundMinX And SegMinX <= GroundMaxX AndAlso
                    SegMaxY >= GroundMinY - 2.0 Then
                    Return True ' Segment intersects terrain
                End If
            Next

            Return False ' No intersection detected
        End Function

        Private Sub AdjustSegmentBelowGround(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double,
                                            ByRef ProfX() As Double, ByRef ProfY() As Double, ByVal Slope1 As Double, ByVal Slope2 As Double)
            ' Adjust both endpoints of a segment to be below ground
            Dim NewY1 As Double = GetSafeElevationBelowGround(X1, ProfX, ProfY, Slope1)
            Dim NewY2 As Double = GetSafeElevationBelowGround(X2, ProfX, ProfY, Slope2)

            ' Update the original coordinates (by reference)
            Y1 = System.Math.Min(Y1, NewY1)
            ' Each end is only ever lowered, using its own SurfaceSlope clearance.
            Y2 = System.Math.Min(Y2, NewY2)
        End Sub

        ''' <summary>
        ''' This is the same as ValidateAndFixGroundIntersectionsPreserveBoundary except that it
        ''' includes the end points 0 and NumPoints. ProfSlope needs NumPoints + 1 entries.
        ''' </summary>
        Private Sub ValidateAndFixGroundIntersections(ByRef XLine() As Double, ByRef YLine() As Double, ByVal NumPoints As Integer,
                                                     ByRef ProfX() As Double, ByRef ProfY() As Double, ByRef ProfSlope() As Double,
                                                     ByVal WallBottomElev As Double)
            ' Ensure all surface points are below ground (with proper clearance)
            For i As Integer = 0 To NumPoints
                ' Pre-calculate safe elevation below ground
                Dim SafeElevation As Double = GetSafeElevationBelowGround(XLine(i), ProfX, ProfY, ProfSlope(i))

                ' Ensure it doesn't violate wall bottom constraint
                If WallBottomElev <> 0.0 Then
                    SafeElevation = System.Math.Max(SafeElevation, WallBottomElev + 1.0)
                End If

                ' Move any surface point above the safe elevation
                YLine(i) = System.Math.Min(YLine(i), SafeElevation)
            Next
        End Sub


        Private Function GetMaxValue(ByRef ValuesArray() As Double) As Double
            ' An empty array throws at index 0.
            GetMaxValue = ValuesArray(0)
            For i As Integer = 1 To ValuesArray.GetUpperBound(0)
                GetMaxValue = System.Math.Max(GetMaxValue, ValuesArray(i))
            Next
        End Function

    End Class

End Module
