' Searches for a slope sliding surface by moving one vertex of a SurfaceLine path per call. The
' moved vertex is clamped against its neighbours and the search window in SlopeSearchSettings,
' then kept or put back depending on geometric acceptance tests. The two AUTO_MovePoints overloads
' and AUTO_MovePointsFollowSurface share one calling protocol: the caller supplies the vertex's
' earlier value in PreviousPt and a PositiveMotionCounter that indexes the direction arrays filled
' by AUTO_SetDirectionVectors, and reads the outcome back through cancel.
' CheckSurfaceIsReasonableSpecificPoint and SlidingSurfaceIntersectedByGround judge spacing,
' angles and ground crossings, and PointFallsWithinWallNotRT rejects points inside non-RT walls.
' The remaining members seed step sizes, test step arrays against a tolerance, and turn support
' elements that cross the slip surface into shear forces on analysis slices.
Partial Friend Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Moves vertex SeedPointID of gp by one step and keeps the move only if the path stays
        ''' acceptable. End vertices stay on the ground profile by recomputing Y from
        ''' SurfaceCalculations.Y_SurfaceGeneral. Interior vertices move in both X and Y and are
        ''' kept between their neighbours. Whenever the point is put back, PreviousPt is written
        ''' into gp and cancel gets the same value as when the point did not move at all. The caller
        ''' must therefore pass the vertex's last accepted position in PreviousPt.
        ''' </summary>
        Public Sub AUTO_MovePoints(ByRef gp As SurfaceLine, ByRef Wall As SummaryTableBuilder.DesignSection, ByRef StageID As Integer, ByRef SeedPointID As Integer, ByVal DispFract As Double, ByVal DimenLimit As Double,
                                   ByRef gy As SlopeSearchSettings, ByRef MaxNormalMotionInteger As Integer(), ByRef MinNormalMotionInteger As Integer(),
                                   ByRef PositiveMotionCounter As Integer, ByRef cancel As Boolean, ByRef groundX As Double(), ByRef groundY As Double(),
                                   ByRef PreviousPt As GraphDrawing2.DataPoint, ByRef s As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel)

            Dim LastIndex As Integer = gp.Points.GetUpperBound(BinaryResources.GetInt(1))
            Dim finalPoint As GraphDrawing2.DataPoint = gp.Points(SeedPointID)
            cancel = BinaryResources.GetInt(1) <> 0

            ' SurfaceLength is a minimum X gap between an interior vertex and its neighbours. It
            ' is the path's X span divided by a product that grows with the vertex count, so the
            ' gap shrinks as vertices are added.
            Dim SurfaceLength As Double = (gp.Points(LastIndex).X - gp.Points(BinaryResources.GetInt(1)).X) / ((LastIndex + BinaryResources.GetInt(0)) * BinaryResources.GetInt(2))
            ' The counter advances on every call and is capped, so it always indexes a slot that
            ' AUTO_SetDirectionVectors has filled. Because the counter is passed ByRef, the caller
            ' sees the new value.
            PositiveMotionCounter += BinaryResources.GetInt(0)
            PositiveMotionCounter = Math.Min(PositiveMotionCounter, BinaryResources.GetInt(19))
            ' Select Case takes the first matching case, so if a path had a single vertex, Case 0
            ' would handle it rather than Case LastIndex.
            Select Case SeedPointID
                Case 0
                    ' For end vertices the counter is also raised to a floor. This limits the end
                    ' points to the upper part of the direction table.
                    PositiveMotionCounter = Math.Max(BinaryResources.GetInt(18), PositiveMotionCounter)
                    ' For end vertices the Y step is replaced by a fixed resource value, because Y
                    ' is recomputed from the ground at the new X anyway.
                    DimenLimit = BinaryResources.GetDouble(8)
                    ' The direction table entry gives both the sign and the scale of the X step
                    ' for this call.
                    DispFract *= MaxNormalMotionInteger(PositiveMotionCounter)
                    ' HighestXValue keeps the left end short of its right-hand neighbour by a
                    ' margin proportional to their current X gap.
                    Dim HighestXValue As Double = gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - BinaryResources.GetDouble(103) * Math.Abs(gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - gp.Points(SeedPointID).X)
                    AUTO_MovePoint(finalPoint, DispFract, DimenLimit)
                    ' The clamps run in a fixed order: the search window first, then the neighbour
                    ' limit, so the neighbour limit wins. Example: with a moved X of 12,
                    ' AUTO_XLmax 10, AUTO_XLmin 2 and HighestXValue 8, X becomes 10, then stays
                    ' 10, then becomes 8.
                    finalPoint.X = Math.Min(finalPoint.X, gy.AUTO_XLmax)
                    finalPoint.X = Math.Max(finalPoint.X, gy.AUTO_XLmin)
                    finalPoint.X = Math.Min(finalPoint.X, HighestXValue)
                    ' Y is taken from the ground at the clamped X, so the left end point stays on
                    ' the surface profile of this stage and wall.
                    finalPoint.Y = SurfaceCalculations.Y_SurfaceGeneral(StageID, finalPoint.X, Wall, Project)
                Case LastIndex
                    PositiveMotionCounter = Math.Max(BinaryResources.GetInt(18), PositiveMotionCounter)
                    DimenLimit = BinaryResources.GetDouble(8)
                    DispFract *= MaxNormalMotionInteger(PositiveMotionCounter)
                    AUTO_MovePoint(finalPoint, DispFract, DimenLimit)
                    finalPoint.X = Math.Min(finalPoint.X, gy.AUTO_XRmax)
                    finalPoint.X = Math.Max(finalPoint.X, gy.AUTO_XRmin)
                    ' LowestXValue mirrors the left-end rule: the right end must stay a
                    ' proportional margin past its left neighbour.
                    Dim LowestXValue As Double = gp.Points(SeedPointID - BinaryResources.GetInt(0)).X + BinaryResources.GetDouble(103) * Math.Abs(gp.Points(SeedPointID).X - gp.Points(SeedPointID - BinaryResources.GetInt(0)).X)
                    finalPoint.X = Math.Max(finalPoint.X, LowestXValue)
                    ' The window clamps are applied again after the neighbour clamp, so here the
                    ' search window wins over the neighbour limit. This is the reverse of the left
                    ' end's order.
                    finalPoint.X = Math.Min(finalPoint.X, gy.AUTO_XRmax)
                    finalPoint.X = Math.Max(finalPoint.X, gy.AUTO_XRmin)
                    finalPoint.Y = SurfaceCalculations.Y_SurfaceGeneral(StageID, finalPoint.X, Wall, Project)
                Case Else
                    ' Interior vertices take both multipliers from the direction tables, so the
                    ' slot chosen by the counter fixes the signs of the X and Y moves together.
                    DispFract *= MaxNormalMotionInteger(PositiveMotionCounter)
                    DimenLimit *= MinNormalMotionInteger(PositiveMotionCounter)
                    AUTO_MovePoint(finalPoint, DispFract, DimenLimit)
                    'LowestXValue: this is the lowest xvalue that the new point should accept
                    'only check for the point to the left of the selected one in our example and of not
                    'because the new x cooridnate is higher than the current point, this won't be a problem
                    Dim LowestXValue As Double = gp.Points(SeedPointID - BinaryResources.GetInt(0)).X + BinaryResources.GetDouble(1) * Math.Abs(gp.Points(SeedPointID).X - gp.Points(SeedPointID - BinaryResources.GetInt(0)).X)
                    'Additional criteria to avoid crossing lines and causing problematic surfaces
                    LowestXValue = Math.Max(LowestXValue, gp.Points(SeedPointID - BinaryResources.GetInt(0)).X + SurfaceLength)

                    Dim HighestXValue As Double = gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - BinaryResources.GetDouble(1) * Math.Abs(gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - gp.Points(SeedPointID).X)
                    HighestXValue = Math.Min(HighestXValue, gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - SurfaceLength)

                    finalPoint.X = Math.Min(finalPoint.X, HighestXValue)
                    finalPoint.X = Math.Max(finalPoint.X, LowestXValue)
                    ' Y may not rise above the higher of the two neighbours, so an interior vertex
                    ' cannot form an upward peak.
                    finalPoint.Y = Math.Min(finalPoint.Y, Math.Max(gp.Points(SeedPointID - BinaryResources.GetInt(0)).Y, gp.Points(SeedPointID + BinaryResources.GetInt(0)).Y))
                    ' Y may not drop below s.Bottom, the lower limit taken from the project
                    ' information passed in.
                    finalPoint.Y = Math.Max(finalPoint.Y, s.Bottom)
                    '---------------Check Wall is not inside--------------------
                    If PointFallsWithinWallNotRT(Wall, finalPoint, StageID) Then
                        gp.Points(SeedPointID) = PreviousPt
                        cancel = BinaryResources.GetInt(0) <> 0
                        Exit Sub
                    End If
            End Select
            ' VB evaluates each comparison before comparing it with False, so this branch runs
            ' when either X or Y differs from the stored vertex. An unchanged point leaves gp as
            ' it is and sets cancel to the rejection value.
            If finalPoint.X = gp.Points(SeedPointID).X = False Or finalPoint.Y = gp.Points(SeedPointID).Y = False Then
                gp.Points(SeedPointID) = finalPoint
            Else
                cancel = BinaryResources.GetInt(0) <> 0
            End If
            ' This test runs even when the point did not move. Its result decides the final cancel
            ' value, overriding the value set just above.
            If CheckSurfaceIsReasonableSpecificPoint(gp, groundX, groundY, SeedPointID, gy) = False Then
                gp.Points(SeedPointID) = PreviousPt
                cancel = BinaryResources.GetInt(0) <> 0
            Else
                cancel = BinaryResources.GetInt(1) <> 0
            End If
        End Sub

        Public Sub AUTO_MovePoints(ByRef gp As SurfaceLine, ByRef myWall As SummaryTableBuilder.DesignSection, ByRef StageID As Integer, ByRef SeedPointID As Integer, ByVal DispFract As Double, ByVal DimenLimit As Double,
                                   ByRef gy As SlopeSearchSettings, ByRef MaxNormalMotionInteger As Integer(), ByRef MinNormalMotionInteger As Integer(),
                                   ByRef PositiveMotionCounter As Integer, ByRef cancel As Boolean, ByRef groundX As Double(), ByRef groundY As Double(),
                                   ByRef PreviousPt As GraphDrawing2.DataPoint, ByRef FixYValue As Boolean, ByRef FixYValueY As Double, ByRef FixYValueToo As Boolean, ByRef FixYValueYToo As Double, ByRef Project As CountryLookup.ProjectModel)
            Dim NumOfVertices As Integer = gp.Points.GetUpperBound(BinaryResources.GetInt(1))
            Dim finalPoint As GraphDrawing2.DataPoint = gp.Points(SeedPointID)
            cancel = BinaryResources.GetInt(1) <> 0
            ' This is the same minimum neighbour gap as in the first overload, computed from the X
            ' span and the vertex count.
            Dim SurfaceLength As Double = (gp.Points(NumOfVertices).X - gp.Points(BinaryResources.GetInt(1)).X) / ((NumOfVertices + BinaryResources.GetInt(0)) * BinaryResources.GetInt(2))

            PositiveMotionCounter += BinaryResources.GetInt(0)
            PositiveMotionCounter = Math.Min(PositiveMotionCounter, BinaryResources.GetInt(19))
            Select Case SeedPointID
                Case 0
                    PositiveMotionCounter = Math.Max(BinaryResources.GetInt(18), PositiveMotionCounter)
                    DimenLimit = BinaryResources.GetDouble(8)
                    DispFract *= MaxNormalMotionInteger(PositiveMotionCounter)
                    Dim HighestXValue As Double = gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - BinaryResources.GetDouble(103) * Math.Abs(gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - gp.Points(SeedPointID).X)
                    AUTO_MovePoint(finalPoint, DispFract, DimenLimit)
                    finalPoint.X = Math.Min(finalPoint.X, gy.AUTO_XLmax)
                    finalPoint.X = Math.Max(finalPoint.X, gy.AUTO_XLmin)
                    finalPoint.X = Math.Min(finalPoint.X, HighestXValue)
                    ' When FixYValue is set, the left end keeps the given elevation instead of
                    ' following the ground at its new X.
                    If FixYValue Then
                        finalPoint.Y = FixYValueY
                    Else
                        finalPoint.Y = SurfaceCalculations.Y_SurfaceGeneral(StageID, finalPoint.X, myWall, Project)
                    End If
                Case NumOfVertices
                    PositiveMotionCounter = Math.Max(BinaryResources.GetInt(18), PositiveMotionCounter)
                    DimenLimit = BinaryResources.GetDouble(8)
                    DispFract *= MaxNormalMotionInteger(PositiveMotionCounter)
                    AUTO_MovePoint(finalPoint, DispFract, DimenLimit)
                    finalPoint.X = Math.Min(finalPoint.X, gy.AUTO_XRmax)
                    finalPoint.X = Math.Max(finalPoint.X, gy.AUTO_XRmin)
                    Dim LowestXValue As Double = gp.Points(SeedPointID - BinaryResources.GetInt(0)).X + BinaryResources.GetDouble(103) * Math.Abs(gp.Points(SeedPointID).X - gp.Points(SeedPointID - BinaryResources.GetInt(0)).X)
                    finalPoint.X = Math.Max(finalPoint.X, LowestXValue)
                    finalPoint.X = Math.Min(finalPoint.X, gy.AUTO_XRmax)
                    finalPoint.X = Math.Max(finalPoint.X, gy.AUTO_XRmin)
                    ' The right end has its own independent Y pin, FixYValueToo with
                    ' FixYValueYToo.
                    If FixYValueToo Then
                        finalPoint.Y = FixYValueYToo
                    Else
                        finalPoint.Y = SurfaceCalculations.Y_SurfaceGeneral(StageID, finalPoint.X, myWall, Project)
                    End If
                Case Else
                    DispFract *= MaxNormalMotionInteger(PositiveMotionCounter)
                    DimenLimit *= MinNormalMotionInteger(PositiveMotionCounter)
                    AUTO_MovePoint(finalPoint, DispFract, DimenLimit)
                    'LowestXValue: this is the lowest xvalue that the new point should accept
                    'only check for the point to the left of the selected one in our example and of not
                    'because the new x cooridnate is higher than the current point, this won't be a problem
                    Dim LowestXValue As Double = gp.Points(SeedPointID - BinaryResources.GetInt(0)).X + BinaryResources.GetDouble(1) * Math.Abs(gp.Points(SeedPointID).X - gp.Points(SeedPointID - BinaryResources.GetInt(0)).X)
                    'Additional criteria to avoid crossing lines and causing problematic surfaces
                    LowestXValue = Math.Max(LowestXValue, gp.Points(SeedPointID - BinaryResources.GetInt(0)).X + SurfaceLength)
                    Dim HighestXValue As Double = gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - BinaryResources.GetDouble(1) * Math.Abs(gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - gp.Points(SeedPointID).X)
                    HighestXValue = Math.Min(HighestXValue, gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - SurfaceLength)
                    finalPoint.X = Math.Min(finalPoint.X, HighestXValue)
                    finalPoint.X = Math.Max(finalPoint.X, LowestXValue)
                    ' Here Y is only capped by the higher neighbour. No lower bound is applied in
                    ' this overload.
                    finalPoint.Y = Math.Min(finalPoint.Y, Math.Max(gp.Points(SeedPointID - BinaryResources.GetInt(0)).Y, gp.Points(SeedPointID + BinaryResources.GetInt(0)).Y))
            End Select
            If finalPoint.X = gp.Points(SeedPointID).X = False Or finalPoint.Y = gp.Points(SeedPointID).Y = False Then
                gp.Points(SeedPointID) = finalPoint
            Else
                cancel = BinaryResources.GetInt(0) <> 0
            End If

            ' The reasonableness test is stored in FinalCheck rather than used directly, so the
            ' wall test below can replace its result.
            Dim FinalCheck As Boolean = CheckSurfaceIsReasonableSpecificPoint(gp, groundX, groundY, SeedPointID, gy)
            ' For an end vertex, a positive result from SurfacePointIsWithinActiveWall replaces
            ' FinalCheck with the GetInt(1) value. That replacement, not the geometric test, then
            ' decides whether the move is kept or reverted.
            If SeedPointID = BinaryResources.GetInt(1) Or SeedPointID = NumOfVertices Then
                If WallAnalysis2.ActiveSurfaceAnalyzer.SurfacePointIsWithinActiveWall(gp.Points(SeedPointID).X, StageID, myWall) >= BinaryResources.GetInt(1) Then FinalCheck = BinaryResources.GetInt(1) <> 0
            End If
            If Not FinalCheck Then
                gp.Points(SeedPointID) = PreviousPt
                cancel = BinaryResources.GetInt(0) <> 0
            Else
                cancel = BinaryResources.GetInt(1) <> 0
            End If
        End Sub

        ''' <summary>
        ''' End points slide along the ground polyline groundX/groundY by a distance measured along the
        ''' line. Interior points move as in AUTO_MovePoints.
        ''' </summary>
        Public Sub AUTO_MovePointsFollowSurface(ByRef gp As SurfaceLine, ByRef Wall As SummaryTableBuilder.DesignSection, ByRef StageID As Integer, ByRef SeedPointID As Integer, ByVal DispFract As Double, ByVal DimenLimit As Double,
                                   ByRef gy As SlopeSearchSettings, ByRef MaxNormalMotionInteger As Integer(), ByRef MinNormalMotionInteger As Integer(),
                                   ByRef PositiveMotionCounter As Integer, ByRef cancel As Boolean, ByRef groundX As Double(), ByRef groundY As Double(),
                                   ByRef PreviousPt As GraphDrawing2.DataPoint, ByRef FixYValue As Boolean, ByRef FixYValueY As Double, ByRef FixYValueToo As Boolean, ByRef FixYValueYToo As Double)
            Dim LastIndex As Integer = gp.Points.GetUpperBound(BinaryResources.GetInt(1))
            Dim finalPoint As GraphDrawing2.DataPoint = gp.Points(SeedPointID)
            cancel = BinaryResources.GetInt(1) <> 0

            ' SurfaceLength is the same minimum neighbour gap as in the other overloads.
            Dim SurfaceLength As Double = (gp.Points(LastIndex).X - gp.Points(BinaryResources.GetInt(1)).X) / ((LastIndex + BinaryResources.GetInt(0)) * BinaryResources.GetInt(2))
            PositiveMotionCounter += BinaryResources.GetInt(0)
            PositiveMotionCounter = Math.Min(PositiveMotionCounter, BinaryResources.GetInt(19))
            Select Case SeedPointID
                Case 0
                    PositiveMotionCounter = Math.Max(BinaryResources.GetInt(18), PositiveMotionCounter)
                    DimenLimit = BinaryResources.GetDouble(8)
                    DispFract *= MaxNormalMotionInteger(PositiveMotionCounter)
                    Dim HighestXValue As Double = gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - BinaryResources.GetDouble(103) * Math.Abs(gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - gp.Points(SeedPointID).X)
                    ' DispFract is used as a distance along the ground line, not as an X shift. If
                    ' the target falls outside the ground line, AUTO_MovePointAlongSurfaceLine
                    ' leaves finalPoint unchanged.
                    AUTO_MovePointAlongSurfaceLine(finalPoint, groundX, groundY, DispFract)
                    ' The correction step moves by the X overshoot measured along the line. On
                    ' sloping ground X changes by at most that amount, so the point moves toward
                    ' the limit without necessarily reaching it.
                    If finalPoint.X > Math.Min(gy.AUTO_XLmax, HighestXValue) Then
                        AUTO_MovePointAlongSurfaceLine(finalPoint, groundX, groundY, Math.Min(gy.AUTO_XLmax, HighestXValue) - finalPoint.X)
                    ElseIf finalPoint.X < gy.AUTO_XLmin Then
                        AUTO_MovePointAlongSurfaceLine(finalPoint, groundX, groundY, gy.AUTO_XLmin - finalPoint.X)
                    End If
                Case LastIndex
                    PositiveMotionCounter = Math.Max(BinaryResources.GetInt(18), PositiveMotionCounter)
                    DimenLimit = BinaryResources.GetDouble(8)
                    DispFract *= MaxNormalMotionInteger(PositiveMotionCounter)
                    ' LowestXValue is computed from the current positions before the move, for the
                    ' same proportional margin past the left neighbour used by the other
                    ' overloads.
                    Dim LowestXValue As Double = gp.Points(SeedPointID - BinaryResources.GetInt(0)).X + BinaryResources.GetDouble(103) * Math.Abs(gp.Points(SeedPointID).X - gp.Points(SeedPointID - BinaryResources.GetInt(0)).X)
                    AUTO_MovePointAlongSurfaceLine(finalPoint, groundX, groundY, DispFract)
                    If finalPoint.X > gy.AUTO_XRmax Then
                        AUTO_MovePointAlongSurfaceLine(finalPoint, groundX, groundY, gy.AUTO_XRmax - finalPoint.X)
                    ElseIf finalPoint.X < Math.Max(gy.AUTO_XRmin, LowestXValue) Then
                        AUTO_MovePointAlongSurfaceLine(finalPoint, groundX, groundY, Math.Max(gy.AUTO_XRmin, LowestXValue) - finalPoint.X)
                    End If
                Case Else
                    DispFract *= MaxNormalMotionInteger(PositiveMotionCounter)
                    DimenLimit *= MinNormalMotionInteger(PositiveMotionCounter)
                    AUTO_MovePoint(finalPoint, DispFract, DimenLimit)
                    'LowestXValue: this is the lowest xvalue that the new point should accept
                    'only check for the point to the left of the selected one in our example and of not
                    'because the new x cooridnate is higher than the current point, this won't be a problem
                    Dim LowestXValue As Double = gp.Points(SeedPointID - BinaryResources.GetInt(0)).X + BinaryResources.GetDouble(1) * Math.Abs(gp.Points(SeedPointID).X - gp.Points(SeedPointID - BinaryResources.GetInt(0)).X)
                    'Additional criteria to avoid crossing lines and causing problematic surfaces
                    LowestXValue = Math.Max(LowestXValue, gp.Points(SeedPointID - BinaryResources.GetInt(0)).X + SurfaceLength)
                    Dim HighestXValue As Double = gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - BinaryResources.GetDouble(1) * Math.Abs(gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - gp.Points(SeedPointID).X)
                    HighestXValue = Math.Min(HighestXValue, gp.Points(SeedPointID + BinaryResources.GetInt(0)).X - SurfaceLength)
                    finalPoint.X = Math.Min(finalPoint.X, HighestXValue)
                    finalPoint.X = Math.Max(finalPoint.X, LowestXValue)
                    finalPoint.Y = Math.Min(finalPoint.Y, Math.Max(gp.Points(SeedPointID - BinaryResources.GetInt(0)).Y, gp.Points(SeedPointID + BinaryResources.GetInt(0)).Y))
            End Select
            If finalPoint.X = gp.Points(SeedPointID).X = False Or finalPoint.Y = gp.Points(SeedPointID).Y = False Then
                gp.Points(SeedPointID) = finalPoint
            Else
                cancel = BinaryResources.GetInt(0) <> 0
            End If
            If CheckSurfaceIsReasonableSpecificPoint(gp, groundX, groundY, SeedPointID, gy) = False Then
                gp.Points(SeedPointID) = PreviousPt
                cancel = BinaryResources.GetInt(0) <> 0
            Else
                cancel = BinaryResources.GetInt(1) <> 0
            End If
        End Sub

        ''' <summary>
        ''' Adds the two deltas to the point in place. DeltaX and DeltaY are ByRef but are not
        ''' changed.
        ''' </summary>
        Public Sub AUTO_MovePoint(ByRef Pt As GraphDrawing2.DataPoint, ByRef DeltaX As Double, ByRef DeltaY As Double)
            Pt.X += DeltaX
            Pt.Y += DeltaY
        End Sub

        ''' <summary>
        ''' Slides finalPoint along the polyline groundX/groundY by Delta, measured along the line.
        ''' It first finds where the point lies along the line, then finds the segment containing
        ''' that position plus Delta and interpolates on it. When the arrays differ in length, the
        ''' point is on no segment, or the target lies before the line's start or past its end, the
        ''' point is left as it is and the method returns the GetInt(1) value. A successful move
        ''' returns the GetInt(0) value.
        ''' </summary>
        Public Function AUTO_MovePointAlongSurfaceLine(ByRef finalPoint As GraphDrawing2.DataPoint, ByRef SurfaceLineXi As Double(), ByRef SurfaceLineYi As Double(), ByRef Delta As Double) As Boolean
            Dim DistanceAlongSurface As Double

            If SurfaceLineXi.Length <> SurfaceLineYi.Length Then Return BinaryResources.GetInt(1) <> 0

            'Check delta is not above the highest/lowest points of the surface
            Dim polyLine As New HelixPile.ObbeNia.sPolylineType
            Dim heighestFirstPolylineSegment As Integer = -1
            ' The start point is captured before any change, so all distances are measured from
            ' the caller's position.
            Dim initialpoint As New HelixPile.ObbeNia.sVertexType(finalPoint.X, finalPoint.Y, BinaryResources.GetDouble(8))
            For i As Integer = BinaryResources.GetInt(1) To SurfaceLineXi.Length - BinaryResources.GetInt(0)
                polyLine.addVertex(New HelixPile.ObbeNia.sVertexType(SurfaceLineXi(i), SurfaceLineYi(i), BinaryResources.GetDouble(8)))
            Next

            ' NumPolylines is the index of the last segment and sizes seglengths, so seglengths(i)
            ' matches getSegmentFromIndex(i).
            Dim NumPolylines As Integer = SurfaceLineXi.Length - BinaryResources.GetInt(3)
            Dim seglengths(NumPolylines) As Double
            Dim totalLength As Double = BinaryResources.GetDouble(8)
            For i = BinaryResources.GetInt(1) To NumPolylines
                seglengths(i) = polyLine.getSegmentFromIndex(i).length
                totalLength += seglengths(i)
            Next
            ' Segment lengths are summed until a segment whose implied rectangle contains the
            ' start point is reached. The partial length to the point is then added from its
            ' distance fraction. The first such segment wins, which matters where segments share a
            ' vertex.
            For i = BinaryResources.GetInt(1) To NumPolylines
                Dim segment As HelixPile.ObbeNia.slineType = polyLine.getSegmentFromIndex(i)
                If segment.isPointInImpliedRectangle(initialpoint) Then
                    Dim distanceFractionFromSeedPoint As Double = segment.getDistanceFractionFromPoint(initialpoint, BinaryResources.GetInt(1) <> 0)
                    DistanceAlongSurface += (segment.length * distanceFractionFromSeedPoint)
                    heighestFirstPolylineSegment = i
                    Exit For    'continue with segment
                Else
                    DistanceAlongSurface += segment.length
                End If
            Next
            ' Staying at -1 means no segment contained the start point, so there is no position
            ' along the line to move from.
            If heighestFirstPolylineSegment = -1 Then Return BinaryResources.GetInt(1) <> 0

            Dim newTotalLength As Double = DistanceAlongSurface + Delta
            ' A target outside 0..totalLength would lie off the ground line, so the move is
            ' refused rather than clamped.
            If newTotalLength < BinaryResources.GetDouble(8) Or newTotalLength > totalLength Then
                Return BinaryResources.GetInt(1) <> 0
            Else
                Dim TargetSegment As Integer = BinaryResources.GetInt(1)
                Dim Remaining As Double = BinaryResources.GetDouble(8), Cumulative As Double = BinaryResources.GetDouble(8)
                For i As Integer = BinaryResources.GetInt(1) To NumPolylines
                    ' Remaining is taken before the current length is added, so when the loop
                    ' exits it is the distance into the target segment. Example: with lengths 3, 4
                    ' and 5 and a target of 5, Cumulative becomes 3 (5 > 3) and then 7 (5 <= 7).
                    ' Remaining is 5 - 3 = 2 and the fraction is 2 / 4 = 0.5 of the second
                    ' segment.
                    Remaining = newTotalLength - Cumulative
                    Cumulative += seglengths(i)
                    If newTotalLength <= Cumulative Then
                        TargetSegment = i
                        Exit For
                    End If
                Next
                ' A zero-length target segment would make the fraction a division by zero, so its
                ' vertex is used directly.
                If seglengths(TargetSegment) = BinaryResources.GetDouble(8) Then
                    Dim Vert As HelixPile.ObbeNia.sVertexType = polyLine.getSegmentFromIndex(TargetSegment).Vertices(BinaryResources.GetInt(1))
                    finalPoint.X = Vert.X
                    finalPoint.Y = Vert.Y
                    Return BinaryResources.GetInt(0) <> 0
                End If
                Dim fraction As Double = Remaining / seglengths(TargetSegment)
                Dim minPt As HelixPile.ObbeNia.sVertexType = polyLine.getSegmentFromIndex(TargetSegment).getPointAtDistanceFraction(fraction)
                finalPoint.X = minPt.X
                finalPoint.Y = minPt.Y
                Return BinaryResources.GetInt(0) <> 0
            End If
        End Function

        ''' <summary>
        ''' Scales a value from StatisticsHelper.GetGausse, called with fixed resource parameters,
        ''' by delta_i. The result therefore grows linearly with the step size passed in.
        ''' </summary>
        Public Function AUTO_ReturnNormalDelta(ByRef delta_i As Double) As Double
            Return StatisticsHelper.GetGausse(BinaryResources.GetDouble(8), BinaryResources.GetDouble(286), BinaryResources.GetInt(0) <> 0, BinaryResources.GetDouble(392), BinaryResources.GetDouble(17)) * delta_i
        End Function

        ''' <summary>
        ''' Fills the two direction tables read by the AUTO_MovePoints methods. Each index holds a
        ''' pair: the MaxNormalMotionInteger entry multiplies the X step and the
        ''' MinTwoDirMotionInteger entry multiplies the Y step, so the PositiveMotionCounter value
        ''' selects one combination of move directions. Both arrays must reach the largest index
        ''' written here, which is also the cap applied to PositiveMotionCounter.
        ''' </summary>
        Public Sub AUTO_SetDirectionVectors(ByRef MaxNormalMotionInteger() As Integer, ByRef MinTwoDirMotionInteger() As Integer)
            Dim index As Integer
            MaxNormalMotionInteger(BinaryResources.GetInt(1)) = BinaryResources.GetInt(1)
            MinTwoDirMotionInteger(BinaryResources.GetInt(1)) = BinaryResources.GetInt(1)
            index = BinaryResources.GetInt(0)
            MaxNormalMotionInteger(index) = BinaryResources.GetInt(0)
            MinTwoDirMotionInteger(index) = BinaryResources.GetInt(0)
            index = BinaryResources.GetInt(3)
            MaxNormalMotionInteger(index) = -1
            MinTwoDirMotionInteger(index) = -1
            index = BinaryResources.GetInt(2)
            MaxNormalMotionInteger(index) = BinaryResources.GetInt(0)
            MinTwoDirMotionInteger(index) = -1
            index = BinaryResources.GetInt(15)
            MaxNormalMotionInteger(index) = -1
            MinTwoDirMotionInteger(index) = BinaryResources.GetInt(0)
            index = BinaryResources.GetInt(16)
            MaxNormalMotionInteger(index) = BinaryResources.GetInt(1)
            MinTwoDirMotionInteger(index) = BinaryResources.GetInt(0)
            index = BinaryResources.GetInt(17)
            MaxNormalMotionInteger(index) = BinaryResources.GetInt(1)
            MinTwoDirMotionInteger(index) = -1
            index = BinaryResources.GetInt(18)
            MaxNormalMotionInteger(index) = BinaryResources.GetInt(0)
            MinTwoDirMotionInteger(index) = BinaryResources.GetInt(1)
            index = BinaryResources.GetInt(19)
            MaxNormalMotionInteger(index) = -1
            MinTwoDirMotionInteger(index) = BinaryResources.GetInt(1)
        End Sub

        ''' <summary>
        ''' Resets every step slot to the initial X and Y step sizes from the search settings. The
        ''' two arrays may differ in length, and each is filled over its own bounds.
        ''' </summary>
        Public Sub AUTO_PassInitialDeltas(ByRef DXI() As Double, ByRef DYI() As Double, ByRef gy As SlopeSearchSettings)
            For i = BinaryResources.GetInt(1) To DXI.GetUpperBound(BinaryResources.GetInt(1))
                DXI(i) = gy.AUTO_DXi
            Next
            For i = BinaryResources.GetInt(1) To DYI.GetUpperBound(BinaryResources.GetInt(1))
                DYI(i) = gy.AUTO_DYi
            Next
        End Sub

        ''' <summary>
        ''' Tests a whole path in two stages. Any pair of consecutive vertices whose X does not
        ''' increase ends the test at once with the starting value of Reasonable. Next, lines from
        ''' the first ground vertex to each later ground vertex are intersected with the path. A
        ''' first intersection strictly between the path's end X values also returns the starting
        ''' value. Only a path that passes both stages returns the value set at the end.
        ''' </summary>
        Public Function CheckSurfaceIsReasonable(ByRef gp As SurfaceLine, ByRef groundX() As Double, ByRef groundY() As Double) As Boolean
            Dim Reasonable As Boolean = BinaryResources.GetInt(1) <> 0

            For i = BinaryResources.GetInt(0) To gp.Points.GetUpperBound(BinaryResources.GetInt(1))
                If gp.Points(i - BinaryResources.GetInt(0)).X >= gp.Points(i).X Then
                    Return Reasonable
                End If
            Next

            Dim StartPoint As GraphDrawing2.DataPoint
            StartPoint.X = groundX(BinaryResources.GetInt(1))
            StartPoint.Y = groundY(BinaryResources.GetInt(1))
            Dim CountSurfaceLine As Integer = groundX.GetUpperBound(BinaryResources.GetInt(1))
            Dim PathUpperBound As Integer = gp.Points.GetUpperBound(BinaryResources.GetInt(1))
            ' Every test segment starts at the same first ground vertex. StartPoint is not
            ' advanced here, unlike in SlidingSurfaceIntersectedByGround.
            For i = BinaryResources.GetInt(0) To CountSurfaceLine
                Dim PointCollection As GraphDrawing2.DataPoint() = Nothing
                Dim EndPoint As New GraphDrawing2.DataPoint
                EndPoint.X = groundX(i)
                EndPoint.Y = groundY(i)
                If gp.PathLineIntersections(StartPoint, EndPoint, PointCollection, BinaryResources.GetInt(0) <> 0) Then
                    If PointCollection(BinaryResources.GetInt(1)).X > gp.Points(BinaryResources.GetInt(1)).X And PointCollection(BinaryResources.GetInt(1)).X < gp.Points(PathUpperBound).X Then
                        Return Reasonable
                    End If
                End If
            Next

            Reasonable = BinaryResources.GetInt(0) <> 0
            Return Reasonable

        End Function

        Public Function CheckSurfaceIsReasonableSpecificPoint(ByRef gp As SurfaceLine, ByRef groundX() As Double, ByRef groundY() As Double, ByRef SeedPointId As Integer, ByRef gy As SlopeSearchSettings) As Boolean
            Dim Reasonable As Boolean = BinaryResources.GetInt(1) <> 0
            Dim SurfaceLineUpperbound As Integer = gp.Points.GetUpperBound(BinaryResources.GetInt(1))
            ' MinimumDistanceCondition is the path's X span divided by a product that grows with
            ' the vertex count, so denser paths allow closer vertices.
            Dim MinimumDistanceCondition As Double = Math.Abs(gp.Points(SurfaceLineUpperbound).X - gp.Points(BinaryResources.GetInt(1)).X) / (BinaryResources.GetInt(16) * SurfaceLineUpperbound)
            Select Case SeedPointId
                Case 0
                    If gp.Points(SeedPointId).X < gp.Points(SeedPointId + BinaryResources.GetInt(0)).X Then
                        If Math.Abs(gp.Points(SeedPointId + BinaryResources.GetInt(0)).X - gp.Points(SeedPointId).X) >= MinimumDistanceCondition Then
                            GoTo CheckPointIntersections
                        End If
                    End If
                Case SurfaceLineUpperbound
                    If gp.Points(SeedPointId).X > gp.Points(SeedPointId - BinaryResources.GetInt(0)).X Then
                        If Math.Abs(gp.Points(SeedPointId).X - gp.Points(SeedPointId - BinaryResources.GetInt(0)).X) >= MinimumDistanceCondition Then
                            GoTo CheckPointIntersections
                        End If
                    End If
                Case Else
                    If gp.Points(SeedPointId).X <= gp.Points(SeedPointId - BinaryResources.GetInt(0)).X Or gp.Points(SeedPointId).X >= gp.Points(SeedPointId + BinaryResources.GetInt(0)).X Or
                            Math.Abs(gp.Points(SeedPointId).X - gp.Points(SeedPointId - BinaryResources.GetInt(0)).X) < MinimumDistanceCondition Or Math.Abs(gp.Points(SeedPointId + BinaryResources.GetInt(0)).X - gp.Points(SeedPointId).X) < MinimumDistanceCondition Then
                        Exit Select
                    End If
                    If gy.LimitNegativeAngle Then
                        Dim AngleParam As Double = GeometryHelpers.ToRadians(gy.NegAngLim)
                        ' The negative-angle limit compares sines of the angle at the seed vertex
                        ' between its two neighbours. It applies only when LimitNegativeAngle is
                        ' set.
                        If Math.Sin(GeometryHelpers.FindAngle_From3Points(gp.Points(SeedPointId), gp.Points(SeedPointId + BinaryResources.GetInt(0)), gp.Points(SeedPointId - BinaryResources.GetInt(0)))) < Math.Sin(AngleParam) Then
                            Exit Select
                        End If
                    End If
                    If gy.LimitAngleSmall Then
                        Dim AngleParam As Double = GeometryHelpers.ToRadians(gy.PosAngLim)
                        ' The small-angle limit compares the angle at the seed vertex itself with
                        ' PosAngLim converted to radians. It applies only when LimitAngleSmall is
                        ' set.
                        If GeometryHelpers.FindAngle_From3Points(gp.Points(SeedPointId), gp.Points(SeedPointId + BinaryResources.GetInt(0)), gp.Points(SeedPointId - BinaryResources.GetInt(0))) < AngleParam Then
                            Exit Select
                        End If
                    End If
CheckPointIntersections:        'Modified around 20.7.2018
                    ' End vertices reach this label from their own cases, so the ground crossing
                    ' and sampling tests apply to every vertex position.
                    If SlidingSurfaceIntersectedByGround(gp, groundX, groundY) Then Exit Select
                    Dim tempx As Double = BinaryResources.GetDouble(8), FoundPoint As Integer = BinaryResources.GetInt(1)
                    ' For each path segment, the ground is sampled at an X built from the
                    ' segment's two end points. The test fails if the ground value found there is
                    ' below the matching combination of their Y values.
                    For i = BinaryResources.GetInt(0) To gp.Points.GetUpperBound(BinaryResources.GetInt(1))
                        If GeometryHelpers.Find_VALatX(groundX, groundY, BinaryResources.GetDouble(17) * (gp.Points(i - BinaryResources.GetInt(0)).X + gp.Points(i).X), tempx, FoundPoint) Then
                            If tempx < BinaryResources.GetDouble(17) * (gp.Points(i - BinaryResources.GetInt(0)).Y + gp.Points(i).Y) Then
                                Exit Select
                            End If
                        End If
                    Next
                    Reasonable = BinaryResources.GetInt(0) <> 0
            End Select
            Return Reasonable
        End Function

        ''' <summary>
        ''' A shared variant that needs no instance. It always applies both angle limits, using the
        ''' angles passed in rather than the flags in gy. For the final test it only checks whether
        ''' the ground crosses the path, without sampling along the path.
        ''' </summary>
        Public Shared Function CheckSurfaceIsReasonableSpecificPoint(ByRef gp As SurfaceLine, ByRef groundX() As Double, ByRef groundY() As Double, ByRef SeedPointId As Integer, ByRef gy As SlopeSearchSettings, ByRef LimitAngNeg As Double, ByRef LimitAngPos As Double) As Boolean
            Dim Reasonable As Boolean = BinaryResources.GetInt(1) <> 0
            Dim MinimumDistanceCondition As Double = Math.Abs(gp.Points(gp.Points.GetUpperBound(BinaryResources.GetInt(1))).X - gp.Points(BinaryResources.GetInt(1)).X) / (BinaryResources.GetInt(16) * gp.Points.GetUpperBound(BinaryResources.GetInt(1)))
            Select Case SeedPointId
                Case 0
                    If gp.Points(SeedPointId).X < gp.Points(SeedPointId + BinaryResources.GetInt(0)).X Then
                        If Math.Abs(gp.Points(SeedPointId + BinaryResources.GetInt(0)).X - gp.Points(SeedPointId).X) >= MinimumDistanceCondition Then
                            GoTo CheckPointIntersections
                        End If
                    End If
                Case gp.Points.GetUpperBound(BinaryResources.GetInt(1))
                    If gp.Points(SeedPointId).X > gp.Points(SeedPointId - BinaryResources.GetInt(0)).X Then
                        If Math.Abs(gp.Points(SeedPointId).X - gp.Points(SeedPointId - BinaryResources.GetInt(0)).X) >= MinimumDistanceCondition Then
                            GoTo CheckPointIntersections
                        End If
                    End If
                Case Else
                    If gp.Points(SeedPointId).X <= gp.Points(SeedPointId - BinaryResources.GetInt(0)).X Or gp.Points(SeedPointId).X >= gp.Points(SeedPointId + BinaryResources.GetInt(0)).X Or
                            Math.Abs(gp.Points(SeedPointId).X - gp.Points(SeedPointId - BinaryResources.GetInt(0)).X) < MinimumDistanceCondition Or Math.Abs(gp.Points(SeedPointId + BinaryResources.GetInt(0)).X - gp.Points(SeedPointId).X) < MinimumDistanceCondition Then
                        Exit Select
                    End If
                    Dim AngleParam As Double = GeometryHelpers.ToRadians(LimitAngNeg)
                    ' The seed angle is computed once and reused for both limits, so the negative
                    ' and positive tests judge the same angle.
                    Dim SeedAngleCriterion As Double = GeometryHelpers.FindAngle_From3Points(gp.Points(SeedPointId), gp.Points(SeedPointId + BinaryResources.GetInt(0)), gp.Points(SeedPointId - BinaryResources.GetInt(0)))
                    If Math.Sin(SeedAngleCriterion) < Math.Sin(AngleParam) Then
                        Exit Select
                    End If
                    AngleParam = GeometryHelpers.ToRadians(LimitAngPos)
                    If SeedAngleCriterion < AngleParam Then
                        Exit Select
                    End If
CheckPointIntersections:        'Modified around 20.7.2018
                    ' Reasonable changes from its starting value only when the ground does not
                    ' cross the path between its ends.
                    If Not SlidingSurfaceIntersectedByGround(gp, groundX, groundY) Then Reasonable = BinaryResources.GetInt(0) <> 0
            End Select
            Return Reasonable
        End Function

        ''' <summary>
        ''' Walks every wall of the section and skips RT walls and walls whose stage flag fb is not
        ''' set. A point strictly between a wall's left surface X and its first right-surface X, and
        ''' above that stage's WallBottomActive, returns the hit value at once. A point that touches
        ''' no wall falls through to the other value.
        ''' </summary>
        Public Function PointFallsWithinWallNotRT(ByRef Section As SummaryTableBuilder.DesignSection, ByRef TestPoint As GraphDrawing2.DataPoint, ByRef StageID As Integer) As Boolean
            For i = BinaryResources.GetInt(1) To Section.GetNumberOfWalls()
                If Not Section.Walls(i).MyWall.UseRT_Wall Then
                    If Section.Walls(i).Stages(StageID).fb Then
                        If TestPoint.X > Section.Walls(i).Stages(StageID).GetSurfaceELleftX() And TestPoint.X < Section.Walls(i).Stages(StageID).RightSurface(BinaryResources.GetInt(1)).X Then
                            If TestPoint.Y > Section.Walls(i).Stages(StageID).WallBottomActive Then
                                Return BinaryResources.GetInt(0) <> 0
                            End If
                        End If
                    End If
                End If
            Next
            Return BinaryResources.GetInt(1) <> 0
        End Function

        ''' <summary>
        ''' Walks the ground polyline one segment at a time and intersects each segment with the
        ''' path. The ground counts as crossing only where the first intersection lies strictly
        ''' between the path's end X values.
        ''' </summary>
        Public Shared Function SlidingSurfaceIntersectedByGround(ByRef gp As SurfaceLine, ByRef groundX() As Double, ByRef groundY() As Double) As Boolean
            Dim Intersected As Boolean
            Dim StartPoint As New GraphDrawing2.DataPoint, EndPoint As New GraphDrawing2.DataPoint
            StartPoint.X = groundX(BinaryResources.GetInt(1))
            StartPoint.Y = groundY(BinaryResources.GetInt(1))
            For i = BinaryResources.GetInt(0) To groundX.GetUpperBound(BinaryResources.GetInt(1))
                EndPoint.X = groundX(i)
                EndPoint.Y = groundY(i)
                Dim Intersections As GraphDrawing2.DataPoint() = Nothing
                If gp.PathLineIntersections(StartPoint, EndPoint, Intersections, BinaryResources.GetInt(0) <> 0) Then
                    ' X values are rounded before comparing so that intersections at the path's
                    ' own end points, which sit on the ground, are not counted because of small
                    ' floating-point differences.
                    If Math.Round(Intersections(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(16)) > Math.Round(gp.Points(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(16)) And Math.Round(Intersections(BinaryResources.GetInt(1)).X, BinaryResources.GetInt(16)) < Math.Round(gp.Points(gp.Points.GetUpperBound(BinaryResources.GetInt(1))).X, BinaryResources.GetInt(16)) Then
                        Return BinaryResources.GetInt(0) <> 0
                    End If
                End If
                ' StartPoint takes EndPoint's values, so the next pass tests the next ground
                ' segment.
                StartPoint = EndPoint
            Next
            Return Intersected
        End Function

        ''' <summary>
        ''' Returns the GetInt(1) value as soon as any entry of DXi or DYi exceeds tol. Otherwise it
        ''' returns the starting value. The two loops run over different index ranges, each taken
        ''' from its own array.
        ''' </summary>
        Public Function AUTO_DXiCheckTolerance(ByRef DXi() As Double, ByRef DYi() As Double, ByRef tol As Double) As Boolean
            Dim ToleranceCheck As Boolean = BinaryResources.GetInt(0) <> 0
            Dim i As Integer
            For i = BinaryResources.GetInt(1) To DXi.GetUpperBound(BinaryResources.GetInt(1))
                If DXi(i) > tol Then
                    ToleranceCheck = BinaryResources.GetInt(1) <> 0
                    Return ToleranceCheck
                End If
            Next
            ' The DYi loop begins at the GetInt(0) index and ends before the array's upper bound,
            ' unlike the DXi loop above.
            For i = BinaryResources.GetInt(0) To DYi.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
                If DYi(i) > tol Then
                    ToleranceCheck = BinaryResources.GetInt(1) <> 0
                    Exit For
                End If
            Next
            Return ToleranceCheck
        End Function

        ''' <summary>
        ''' Builds a candidate path with as many points as gp1. Each coordinate is set from
        ''' GetDouble(11) times the candidate's own current coordinate minus gp1's. The candidate is
        ''' copied into gp3 only if CheckSurfaceIsReasonable accepts it, so gp3 is left unchanged
        ''' when the check fails.
        ''' </summary>
        Public Function AUTO_ExtrapolateSurface(ByRef gp1 As SurfaceLine, ByRef gp2 As SurfaceLine, ByRef gp3 As SurfaceLine, ByRef groundX() As Double, ByRef groundY() As Double) As Boolean
            Dim tempgpUseBelow As New SurfaceLine
            Dim i As Integer
            ReDim tempgpUseBelow.Points(gp1.Points.GetUpperBound(BinaryResources.GetInt(1)))
            For i = BinaryResources.GetInt(1) To gp1.Points.GetUpperBound(BinaryResources.GetInt(1))
                tempgpUseBelow.Points(i).X = BinaryResources.GetDouble(11) * tempgpUseBelow.Points(i).X - gp1.Points(i).X
            Next
            For i = BinaryResources.GetInt(1) To gp1.Points.GetUpperBound(BinaryResources.GetInt(1))
                tempgpUseBelow.Points(i).Y = BinaryResources.GetDouble(11) * tempgpUseBelow.Points(i).Y - gp1.Points(i).Y
            Next
            Dim Reasonable As Boolean = CheckSurfaceIsReasonable(tempgpUseBelow, groundX, groundY)
            If Reasonable Then
                tempgpUseBelow.Copy(tempgpUseBelow, gp3)
            End If
            Return Reasonable
        End Function

        ''' <summary>
        ''' Applies the shear resistance of every active support element of type GetInt(15) to the
        ''' slice it crosses. Elements of other types, or not active in StageID, are skipped.
        ''' </summary>
        Public Sub SetSupportElementResistances(ByRef Elements As List(Of SupportElements.SupportElement), ByRef StageID As Integer, ByRef Wall As SummaryTableBuilder.DesignSection, ByRef ReductionFlag As Integer,
                                                   ByRef Analysis As SlopeAnalysis, ByRef SearchSettings As SlopeSearchSettings, ByRef SlipPt As SlipPoint,
                                                   ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef Composite As BoringHelpers.Boring, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByVal GenerateNormalForcesOnly As Boolean)
            ' ActivePileIndex starts at -1 and advances only for qualifying elements, so the first
            ' qualifying element uses Constraints(0) and the index counts only those elements.
            Dim ActivePileIndex As Integer = -1

            For Each myPiX As SupportElements.SupportElement In Elements
                If myPiX.IsActive(StageID) And myPiX.Type = BinaryResources.GetInt(15) Then
                    ActivePileIndex += BinaryResources.GetInt(0)
                    'SUPPORT ELEMENT may be part of other user surface or slice
                    Dim MyMaterialID As Integer = -1

                    ' TshearSupportElementPile returns the resistance per unit length and, through
                    ' the ByRef MyMaterialID, the slice it crosses. A negative id means the
                    ' element misses the slip surface.
                    Dim VperLength_MAX As Double = CDbl(TshearSupportElementPile(myPiX, StageID, Wall, ReductionFlag, Analysis, SearchSettings, SlipPt, SoilLayers, Composite, CodeSet, MyMaterialID,
                                                                            Constraints(ActivePileIndex)))

                    'Apply support element forces
                    If MyMaterialID >= BinaryResources.GetInt(1) Then
                        ' The element's angle is converted to radians and shifted by a fixed
                        ' resource angle before being passed to the slice force routines.
                        Dim sng_alpha As Double = GeometryHelpers.ToRadians(myPiX.Angle) - BinaryResources.GetDouble(12)
                        If GenerateNormalForcesOnly Then
                            'Apply support element forces to insert to slices
                            If ReductionFlag <> 0 Then VperLength_MAX *= (BinaryResources.GetInt(1) - ReductionFlag)
                            ' With GenerateNormalForcesOnly set, only normal forces go to the
                            ' slice. Otherwise the moment-based routine runs, with zero values for
                            ' its two extra arguments.
                            Analysis.Slices(MyMaterialID).Force_GenerateNormalNailForcesToSlices(VperLength_MAX, sng_alpha, ReductionFlag, BinaryResources.GetInt(0) <> 0)
                        Else
                            If ReductionFlag <> 0 Then VperLength_MAX *= (BinaryResources.GetInt(1) - ReductionFlag)
                            Analysis.Slices(MyMaterialID).Force_GenerateMomentsForcesToSlices(VperLength_MAX, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), sng_alpha, ReductionFlag, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Finds where the pile from its start point to its end point crosses the sliding line and
        ''' runs a pushover analysis at that depth. It returns the pile's shear capacity per unit
        ''' spacing at the crossing. If there is no crossing, ShearCapacity keeps its default of
        ''' zero. MyMaterialID is reset to -1 first, so a stale slice id from an earlier call is
        ''' never reused.
        ''' </summary>
        Public Function TshearSupportElementPileExact(ByRef myPi As SupportElements.SupportElement, ByRef StageID As Integer, ByRef Wall As SummaryTableBuilder.DesignSection, ByRef ReductionFlag As Integer,
                                              ByRef Analysis As SlopeAnalysis, ByRef SearchSettings As SlopeSearchSettings, ByRef SlipPt As SlipPoint,
                                              ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef Composite As BoringHelpers.Boring, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef MyMaterialID As Integer, ByRef Project As CountryLookup.ProjectModel) As Object

            MyMaterialID = -1
            Dim SlidingLine As SlopeAnalysis = Analysis
            Dim ShearCapacity As Double, pxLeft As Double, YIncrement As Double
            If SlidingLine.IntersectsLine(pxLeft, YIncrement, myPi.StartX(), myPi.StartZ(), myPi.EndX(), myPi.EndZ(), MyMaterialID) Then
                Dim LIfunc As New MOD_HelicalPileResults.HelicalPileResults 'LateralForces structure
                Dim masInternalForces As New PileAnalysisModule.PileAnalyzer
                LIfunc = masInternalForces.PerformePilePushOverAllStagesAtLengthFromTop(Wall, myPi, SoilLayers, YIncrement, StageID, Project, ReductionFlag)
                ' pile_length combines the X and Z offsets from the pile start to the crossing
                ' point, with each difference raised to the power GetDouble(11). The capacities
                ' below are read at that depth.
                Dim pile_length As Double = Math.Sqrt((myPi.StartX() - pxLeft) ^ BinaryResources.GetDouble(11) + (myPi.StartZ() - YIncrement) ^ BinaryResources.GetDouble(11))

                Dim Vcap_MAX As Double = LIfunc.GetVcapAtDepth(pile_length, StageID)
                Dim Mcap_MAX As Double = LIfunc.GetMcapAtDepth(pile_length, StageID, ReductionFlag)

                ' Moments in the stage's lateral response are made positive. The lookup of lateral
                ' force at the moment capacity then works on magnitudes, whatever their sign.
                For i As Integer = BinaryResources.GetInt(1) To LIfunc.LateralPY(StageID).PY.GetUpperBound(BinaryResources.GetInt(1))
                    LIfunc.LateralPY(StageID).PY(i).M = Math.Abs(LIfunc.LateralPY(StageID).PY(i).M)
                Next
                Dim MLimit As Double = LIfunc.ReturnLateralFxAtMoment(LIfunc.LateralPY(StageID), Mcap_MAX)
                ' The smaller of the direct shear capacity and the lateral force at the moment
                ' limit governs, divided by the pile spacing. Example: with Vcap_MAX 120, MLimit
                ' 90 and Spacing 1.5, the result is 90 / 1.5 = 60.
                ShearCapacity = Math.Min(Vcap_MAX, MLimit) / myPi.Spacing
            End If

            Return ShearCapacity
        End Function

    End Class
End Module
