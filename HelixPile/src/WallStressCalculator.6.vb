' Turns a closed polygon of wall nodes (NodeX, NodeY) into sampled line segments, each holding
' point coordinates, an angle, direction signs and bottom or key flags, and then refines them.
' Set_RT_Wall_Lines is the entry point: it fills LineSegments, calls Sort_RT_Wall_Points and, for
' ZType.RiverTrainning, Set_RT_SegmentWallInclinationAngles, and then resizes the reinforcement
' set to one entry per segment. Refine_RT_Wall_EL and Place_RT_Wal_SoilP work on the LineSegments
' built there, and need the sxi and ci, cj, fri, frj arrays to be allocated beforehand. The other
' routines clip stage surfaces to the wall's extent, lay out a reinforcement line, and intersect a
' path with a segment. All state is shared through the WallData and related objects passed by
' reference.
Imports DeepEx2

Partial Module WallStressCalculator

    '=========================================================================================================
    '=========================================================================================================
    Public Sub Set_RT_Wall_Lines(ByRef sws As WallData, ByRef gss As WallAnalysis.RetainingWall)

        Dim JJ, II, IJ As Integer
        Dim stepX, stepY, stepL As Double
        Dim L As Double
        Dim NPk, ji As Integer
        Dim xDir, yDir As Integer
        Dim IsAtBot, IsKey As Boolean

        ' Lower bound on intervals per segment, so short edges still get at least 16 intervals (17
        ' points).
        Dim Mnp As Integer = 16

        ' One segment is made per node index below NodeX's upper bound, so LineSegments gets JJ
        ' entries, 0 to JJ-1.
        JJ = sws.NodeX.GetUpperBound(0)
        ReDim sws.LineSegments(JJ - 1)


        ' Defaults keep stepL finite: Nd falls back to 45, and the wall height falls back to gss.L
        ' and then to 96.
        If gss.Nd = 0 Then gss.Nd = 45

        If sws.WallHeight = 0.0# Then sws.WallHeight = gss.L
        If sws.WallHeight = 0 Then sws.WallHeight = 96

        ' Target spacing along every edge; for example, height 96 with Nd 45 gives about 2.133.
        stepL = sws.WallHeight / gss.Nd


        For II = 0 To JJ - 1 Step 1
            ji = II + 1
            ' The last segment closes the outline back to node 0, so the node at index JJ is never
            ' an end of any segment in this loop.
            If II = JJ - 1 Then ji = 0
            L = Math.Sqrt((sws.NodeX(ji) - sws.NodeX(II)) ^ 2.0# + (sws.NodeY(ji) - sws.NodeY(II)) ^ 2.0#)
            ' Zero-length edges are skipped and keep Nothing arrays, which is why later passes
            ' test xp, yp or IsAtBot for Nothing.
            If L = 0.0# Then Continue For

            ' Rounds L/stepL and raises it to Mnp: with stepL about 2.133, an edge of 64 gives 30
            ' intervals, and an edge of 10 gives 5, which is lifted to 16.
            NPk = CInt(L / stepL)
            NPk = Math.Max(Mnp, NPk)
            stepX = (sws.NodeX(ji) - sws.NodeX(II)) / NPk
            stepY = (sws.NodeY(ji) - sws.NodeY(II)) / NPk

            sws.LineSegments(II).np = NPk
            ' The arrays run from 0 to NPk, so both end nodes are stored as points.
            ReDim sws.LineSegments(II).xp(sws.LineSegments(II).np)
            ReDim sws.LineSegments(II).yp(sws.LineSegments(II).np)
            ReDim sws.LineSegments(II).xDir(sws.LineSegments(II).np)
            ReDim sws.LineSegments(II).yDir(sws.LineSegments(II).np)
            ReDim sws.LineSegments(II).an(sws.LineSegments(II).np)
            ReDim sws.LineSegments(II).xDir(sws.LineSegments(II).np)
            ReDim sws.LineSegments(II).yDir(sws.LineSegments(II).np)
            ReDim sws.LineSegments(II).IsAtBot(sws.LineSegments(II).np)
            ReDim sws.LineSegments(II).IsKey(sws.LineSegments(II).np)

            ' The angle is taken with the end node first and the start node second; both direction
            ' signs below come from it.
            Dim ang As Double = FindAnglefromX(sws.NodeX(ji), sws.NodeY(ji), sws.NodeX(II), sws.NodeY(II))

            ' xDir is the sign of sin(ang) and yDir the sign of -cos(ang); the tests are exact, so
            ' a direction is zero only when that sine or cosine is exactly zero.
            Select Case Math.Sin(ang)
                Case < 0.0#
                    xDir = -1
                Case = 0.0#

                    xDir = 0
                Case > 0.0#

                    xDir = 1
            End Select

            Select Case -Math.Cos(ang)
                Case < 0.0#

                    yDir = -1
                Case = 0.0#

                    yDir = 0
                Case > 0.0#

                    yDir = 1
            End Select

            ' Vertical edges get yDir 0 even when floating-point rounding leaves cos(ang) slightly
            ' off zero.
            If sws.NodeX(ji) = sws.NodeX(II) Then yDir = 0

            IsKey = False : IsAtBot = False

            ' Check Side

            If sws.NodeY(II) <= sws.NodeY(0) And sws.NodeY(ji) <= sws.NodeY(0) And L > 0.0# Then
                IsAtBot = True
                If sws.NodeY(II) <> sws.NodeY(ji) Then IsKey = True
            End If

            ' Correct line segments
            If sws.useUserPTS Then
                ' With user points, edges with negative yDir are never bottom edges; when the user
                ' has a key, an edge with either end strictly below node 0 becomes a key if it is
                ' sloped, or a bottom edge if it is horizontal.
                If yDir < 0 Then IsAtBot = False
                If sws.UserHasKey Then
                    Dim BoxY As Double = sws.NodeY(0)
                    If sws.NodeY(II) < BoxY Or sws.NodeY(ji) < BoxY Then
                        If sws.NodeY(II) <> sws.NodeY(ji) Then
                            IsKey = True
                        Else
                            IsAtBot = True
                        End If
                    End If
                End If
            End If

            If II = JJ - 1 Then II = II
            ' Linear interpolation from node II; every point of a segment shares the same angle,
            ' directions and flags, so later passes read index 0 as representative.
            For IJ = 0 To NPk
                sws.LineSegments(II).xp(IJ) = sws.NodeX(II) + stepX * IJ
                sws.LineSegments(II).yp(IJ) = sws.NodeY(II) + stepY * IJ
                sws.LineSegments(II).an(IJ) = ang
                sws.LineSegments(II).xDir(IJ) = xDir
                sws.LineSegments(II).yDir(IJ) = yDir
                sws.LineSegments(II).IsKey(IJ) = IsKey
                sws.LineSegments(II).IsAtBot(IJ) = IsAtBot
            Next IJ
        Next II

        ' Sorting has to follow point generation and come before the direction passes, which
        ' compare xp(0) with xp(NPk) in sorted order.
        Call Sort_RT_Wall_Points(sws)

        If sws.Type = ZType.RiverTrainning Then

            ' Reads xDir(0) of the segments, so it must run after they are filled.
            Call Set_RT_SegmentWallInclinationAngles(sws, gss)

            If gss.WallIsInclined Then
                ' For an inclined wall, every point of the last segment is made a bottom point
                ' with no horizontal direction.
                JJ = sws.LineSegments.GetUpperBound(0)
                If sws.LineSegments(JJ).IsAtBot IsNot Nothing Then
                    For II = 0 To sws.LineSegments(JJ).IsAtBot.GetUpperBound(0)
                        sws.LineSegments(JJ).IsAtBot(II) = True
                        sws.LineSegments(JJ).xDir(II) = 0
                    Next II
                End If
            End If

            ' Find starting index to start check for Horizontal Conditions
            For II = 0 To sws.LineSegments.GetUpperBound(0)
                ' The first segment whose end point or start node reaches gss.Top (compared at 2
                ' decimals) sets IJ; earlier segments that run leftward and downward with yDir 1
                ' have their whole xDir array set to zero.
                NPk = sws.LineSegments(II).np
                If sws.LineSegments(II).yp IsNot Nothing Then
                    If Math.Round(sws.LineSegments(II).yp(NPk), 2) >= Math.Round(gss.Top, 2) Or Math.Round(sws.NodeY(II), 2) >= Math.Round(gss.Top, 2) Then
                        IJ = II : Exit For
                    ElseIf sws.LineSegments(II).xp(0) > sws.LineSegments(II).xp(NPk) AndAlso (sws.LineSegments(II).yp(0) > sws.LineSegments(II).yp(NPk) And sws.LineSegments(II).yDir(0) = 1) Then
                        ArraySetVal(sws.LineSegments(II).xDir, 0.0#)
                    End If
                End If
            Next II

            ' From that start index, leftward rising segments with yDir 1 also lose xDir, until
            ' the first bottom segment is met; the last segment is not examined here.
            For II = IJ To sws.LineSegments.GetUpperBound(0) - 1
                If sws.LineSegments(II).IsAtBot IsNot Nothing Then
                    If sws.LineSegments(II).IsAtBot(0) Then Exit For
                    NPk = sws.LineSegments(II).np
                    If sws.LineSegments(II).xp(0) > sws.LineSegments(II).xp(NPk) AndAlso (sws.LineSegments(II).yp(0) < sws.LineSegments(II).yp(NPk) And sws.LineSegments(II).yDir(0) = 1) Then
                        ArraySetVal(sws.LineSegments(II).xDir, 0.0#)
                    End If
                End If
            Next II

        End If

        If sws.Reinforcements IsNot Nothing Then
            ' Keeps one reinforcement per segment: the set is resized to the segment upper bound,
            ' and each added entry is a clone of the last entry that existed before, or of entry 0
            ' when the list was empty.
            If sws.Reinforcements.Count - 1 <> sws.LineSegments.GetUpperBound(0) Then
                NPk = sws.Reinforcements.Count - 1
                JJ = sws.LineSegments.GetUpperBound(0)
                sws.ResizeReinforcementSet(JJ, False)
                Math.Min(NPk, JJ)

                If NPk + 1 <= JJ Then
                    For II = NPk + 1 To JJ Step 1
                        Dim j1 As Integer = Math.Max(NPk, 0)
                        sws.Reinforcements(II) = sws.Reinforcements(j1).clone()
                    Next II
                End If
            End If
        End If

        II = II

    End Sub

    '=========================================================================================================
    '=========================================================================================================
    Public Sub Set_RT_SegmentWallInclinationAngles(ByRef sws As WallData, ByRef gss As WallAnalysis.RetainingWall)

        Dim J, JK As Integer
        Dim ang As Double
        Dim cm As Double

        ' -1 means no node lies at gss.Top, and then no angles are changed.
        JK = -1

        For J = 0 To sws.NodeX.GetUpperBound(0) - 1
            ' Equality at 15 decimals is close to an exact comparison; the last node index is not
            ' searched.
            If Math.Round(sws.NodeY(J), 15) = Math.Round(gss.Top, 15) Then
                JK = J
                Exit For
            End If
        Next J

        If JK >= 0 Then

            Dim jM As Integer
            ' jM starts at 0 and is incremented before use, so it always equals J+1 and cm is the
            ' cosine of the edge leaving node J.
            For J = 0 To JK - 3
                jM = jM + 1
                cm = Math.Cos(FindAnglefromX(sws.NodeX(jM), sws.NodeY(jM), sws.NodeX(J), sws.NodeY(J)))
                ' Scans nodes at least three steps ahead, up to the node before JK. The first
                ' chord from node J whose cosine is below the edge's (for example 0.3 against 0.5)
                ' overwrites the angle of each segment J to II-1 that has a nonzero xDir.
                For II = J + 3 To JK - 1
                    ang = FindAnglefromX(sws.NodeX(II), sws.NodeY(II), sws.NodeX(J), sws.NodeY(J))
                    If Math.Cos(ang) < cm Then
                        For IJ = J To II - 1
                            If sws.LineSegments(IJ).xDir(0) <> 0 Then
                                ArraySetVal(sws.LineSegments(IJ).an, ang)
                            End If
                        Next IJ
                        ' Only the first qualifying II is used for each J; a later J can overwrite
                        ' angles that an earlier J set.
                        Exit For
                    End If
                Next II
            Next J

        End If


    End Sub

    '=========================================================================================================
    '=========================================================================================================
    Public Sub Sort_RT_Wall_Points(ByRef sws As WallData)

        Dim J, JK As Integer
        Dim X0(), Y0() As Double

        ' Horizontal edges are made to run with increasing X and sloped edges to run downward;
        ' vertical edges keep their order.
        For J = 0 To sws.LineSegments.GetUpperBound(0) - 0
            If sws.LineSegments(J).xp IsNot Nothing Then
                JK = sws.LineSegments(J).xp.GetUpperBound(0)
                'Loop over the nodes of the points
                If sws.LineSegments(J).yp(0) = sws.LineSegments(J).yp(JK) And sws.LineSegments(J).xp(0) <> sws.LineSegments(J).xp(JK) Then
                    ' Copies go to temporaries first, because writing the reversed values in place
                    ' would overwrite values that are still needed.
                    If sws.LineSegments(J).xp(0) > sws.LineSegments(J).xp(JK) Then
                        ReDim X0(JK), Y0(JK)
                        For JL = 0 To JK
                            X0(JL) = sws.LineSegments(J).xp(JL)
                            Y0(JL) = sws.LineSegments(J).yp(JL)
                        Next JL
                        For JL = 0 To JK
                            sws.LineSegments(J).xp(JL) = X0(JK - JL)
                            sws.LineSegments(J).yp(JL) = Y0(JK - JL)
                        Next JL
                    End If
                ElseIf sws.LineSegments(J).yp(0) <> sws.LineSegments(J).yp(JK) And sws.LineSegments(J).xp(0) <> sws.LineSegments(J).xp(JK) Then
                    ' A rising sloped edge is reversed so that yp(0) is the higher end; only xp
                    ' and yp move, since the angle, direction and flag arrays hold one value per
                    ' segment.
                    If sws.LineSegments(J).yp(0) < sws.LineSegments(J).yp(JK) Then
                        ReDim X0(JK), Y0(JK)
                        For JL = 0 To JK
                            X0(JL) = sws.LineSegments(J).xp(JL)
                            Y0(JL) = sws.LineSegments(J).yp(JL)
                        Next JL
                        For JL = 0 To JK
                            sws.LineSegments(J).xp(JL) = X0(JK - JL)
                            sws.LineSegments(J).yp(JL) = Y0(JK - JL)
                        Next JL
                    End If
                End If
            End If
        Next J
    End Sub

    '====================================================================================================
    '  Refine the EL as to conform to the layer boundary points
    '====================================================================================================
    Public Sub Refine_RT_Wall_EL(ByRef sws As WallData, ByRef Layers As BoringHelpers.Boring)

        Dim J As Integer
        Dim JK As Integer
        Dim J1 As Integer
        ' ENI counts the layer boundaries already passed and is not reset between segments, so
        ' boundaries must be met in order over the whole outline.
        Dim ENI As Integer
        Dim ELC As Double

        For J = 0 To sws.LineSegments.GetUpperBound(0) - 0

            ' The loop bound comes from sxi, which must already be allocated for every segment.
            JK = sws.LineSegments(J).sxi.GetUpperBound(0)

            'Loop over the nodes of the points
            For J1 = 0 To JK - 1

                If Layers.Nlayers > 1 Then
                    ' ENI < Nlayers keeps ENI+1 at most Nlayers; J1+1 < JK leaves out the final
                    ' pair of points.
                    If ENI < Layers.Nlayers And J1 + 1 < JK Then
                        If sws.LineSegments(J).yp(J1) > sws.LineSegments(J).yp(J1 + 1) Then
                            ' A descending pair that straddles boundary EL has its nearer point
                            ' moved onto EL; for example, yp 10 and 8 with EL 9.5 give ELD 0.5 and
                            ' ELC 1.5, so yp(J1) becomes 9.5.
                            If Layers.Layers(ENI + 1).EL <= sws.LineSegments(J).yp(J1) And
                                    Layers.Layers(ENI + 1).EL > sws.LineSegments(J).yp(J1 + 1) Then

                                Dim ELD As Double = Math.Abs(sws.LineSegments(J).yp(J1) - Layers.Layers(ENI + 1).EL)
                                ELC = Math.Abs(Layers.Layers(ENI + 1).EL - sws.LineSegments(J).yp(J1 + 1))
                                If ELD <= ELC Then sws.LineSegments(J).yp(J1) = Layers.Layers(ENI + 1).EL
                                If ELD > ELC Then sws.LineSegments(J).yp(J1 + 1) = Layers.Layers(ENI + 1).EL

                                ENI = ENI + 1
                                If ENI > Layers.Nlayers Then ENI = Layers.Nlayers
                            End If
                        ElseIf sws.LineSegments(J).yp(J1) < sws.LineSegments(J).yp(J1 + 1) AndAlso
                                (Layers.Layers(ENI + 1).EL >= sws.LineSegments(J).yp(J1) And
                                Layers.Layers(ENI + 1).EL < sws.LineSegments(J).yp(J1 + 1)) Then

                            ' Ascending pair: the same nearest-point rule, with the roles of the
                            ' two points swapped.
                            Dim ELD As Double = Math.Abs(sws.LineSegments(J).yp(J1 + 1) - Layers.Layers(ENI + 1).EL)
                            ELC = Math.Abs(Layers.Layers(ENI + 1).EL - sws.LineSegments(J).yp(J1))
                            If ELD <= ELC Then sws.LineSegments(J).yp(J1 + 1) = Layers.Layers(ENI + 1).EL
                            If ELD > ELC Then sws.LineSegments(J).yp(J1) = Layers.Layers(ENI + 1).EL

                            ENI = ENI + 1
                            If ENI > Layers.Nlayers Then ENI = Layers.Nlayers
                        End If
                    End If
                End If

            Next J1
        Next J
    End Sub

    '=========================================================================================================
    '=========================================================================================================
    Public Sub RT_Wall_RedimREB(ByRef sws As WallData, ByRef IJmax As Integer)

        Dim J As Integer
        ' Any exception is caught and ignored, and the set is left as far as the resize and
        ' cloning got.
        Try
            Dim NPk As Integer = sws.Reinforcements.Count - 1
            ' Resizes to the larger of the current upper bound and IJmax, so the set never shrinks
            ' here.
            sws.ResizeReinforcementSet(Math.Max(NPk, IJmax), False)
            If NPk < IJmax Then
                ' Each new entry is a clone of the last original entry.
                For J = NPk + 1 To IJmax
                    sws.Reinforcements(J) = sws.Reinforcements(NPk).clone()
                Next J
            End If
        Catch ex As Exception

        End Try

    End Sub

    '=================================================================================================================================
    '   SetNormalLine_Reinforcement
    '=================================================================================================================================
    '   This subroutine sets a line parallel to the reinforcement bar line that restricts the reinforcement placement
    '   starting from the top of the wall.
    '=================================================================================================================================
    Public Sub SetNormalLine_Reinforcement(ByRef EBS1 As SlabDesign.Rebar, ByRef REBS1 As SlabDesign.Rebar,
                                         ByRef Lmp1 As Double, ByRef xp() As Double, ByRef yp() As Double,
                                         ByRef x12 As Double, ByRef x11 As Double, ByRef y12 As Double, ByRef y11 As Double,
                                         ByVal De1 As Double, ByVal Dt1 As Double, ByVal Ds1 As Double, ByRef ISET As Integer,
                                         ByRef MSP As ProjectInfoHelper.ProjectInfo2)


        Dim RebarPen As New System.Drawing.Pen(Drawing.Color.Black)
        Dim Drebar As Integer = CInt(EBS1.Diameter)
        Dim z As Double
        Dim J As Integer
        Dim Lnew As Double
        Dim xv1(), yv1() As Double
        Dim NPt As Integer
        Dim dang As Double
        Dim Lnp As Double

        ' z is set only for ISET 0 (a resource value) and for ISET 3 or more (the project scale);
        ' for any other value it stays 0.
        Select Case ISET
            Case 0
                z = BinaryResources.GetDouble(95)
            Case Is >= 3
                z = MSP.Scale
        End Select

        ' The three offsets are rescaled by a resource factor over z, putting them in the same
        ' units as the Diameter/z terms below.
        Dt1 *= BinaryResources.GetDouble(9) / z
        Ds1 *= BinaryResources.GetDouble(9) / z
        De1 *= BinaryResources.GetDouble(9) / z

        ' Lnew is the distance between the two given points; the line is laid out along X as if
        ' the bar were horizontal, then rotated.
        Lnew = Math.Sqrt((y11 - y12) ^ 2 + (x11 - x12) ^ 2)

        ReDim xv1(2)
        ReDim yv1(2)
        ' The line starts Dt1 before x12 and ends Ds1 past the far end, each pulled in by one
        ' REBS1 diameter, and it sits De1 plus half of each bar's diameter below y12.
        xv1(0) = x12 - Dt1 + REBS1.Diameter / z
        yv1(0) = y12 - De1 - EBS1.Diameter / (2 * z) - REBS1.Diameter / (2 * z)
        xv1(1) = x12 + Lnew + Ds1 - REBS1.Diameter / z
        yv1(1) = y12 - De1 - EBS1.Diameter / (2 * z) - REBS1.Diameter / (2 * z)
        dang = FindAnglefromX(x11, y11, x12, y12)
        ' The interval count is the line length in unscaled units over the spacing Lmp1, rounded
        ' and at least 1. If the spacing is still above Lmp1, one interval is added: length*z 100
        ' with Lmp1 30 gives 3, spacing 33.3, so 4 intervals of 25.
        Lnp = Math.Abs(xv1(1) - xv1(0)) * z / Lmp1
        ' With zero spacing NPt starts at 1, and the spacing check then adds one more whenever the
        ' line has positive length.
        If Lmp1 = 0.0# Then Lnp = 0.0#
        Lnp = Math.Round(Lnp, 0)
        NPt = CInt(Lnp)
        NPt = Math.Max(NPt, 1)
        Dim DL As Double = Math.Abs(xv1(1) - xv1(0)) / NPt
        If DL > Lmp1 / z Then
            NPt += 1
            DL = Math.Abs(xv1(1) - xv1(0)) / NPt
        End If
        ' xp and yp are resized to NPt+1 points, and every entry is overwritten below.
        ReDim Preserve xp(NPt)
        ReDim Preserve yp(NPt)
        For J = 0 To NPt Step 1
            xp(J) = xv1(0) + DL * J
            yp(J) = yv1(0)
        Next J
        ' Rotates the flat line about (x12, y12) by the angle between the two given points; this
        ' is skipped when that angle is zero.
        If dang <> 0.0# Then Rotate_CoordinatesMult(xp, yp, x12, y12, dang)
        RebarPen.Dispose()
    End Sub

    '=================================================================================================================================
    '   This subroutine sets line yp = ye inside the box (no footing, no slope, only returns wall base)
    '=================================================================================================================================
    Public Sub Set_RT_WallBaseUserLines(ByRef sws As WallData)

        Dim J, JK As Integer
        Dim ang As Double

        ' The direction comes from nodes J and J+1, so NodeX must hold at least one more entry
        ' than LineSegments.
        For J = 0 To sws.LineSegments.GetUpperBound(0)
            JK = J + 1
            ang = FindAnglefromX(sws.NodeX(JK), sws.NodeY(JK), sws.NodeX(J), sws.NodeY(J))
            ' sin(ang + pi) equals -sin(ang), so this picks edges whose angle has a sine of 0.999
            ' or more (the sign that gives xDir 1 in Set_RT_Wall_Lines) and marks all their points
            ' as bottom points.
            If Math.Sin(ang + Math.PI) <= -0.999 Then
                For J1 = 0 To sws.LineSegments(J).xp.GetUpperBound(0)
                    sws.LineSegments(J).IsAtBot(J1) = True
                Next J1
            End If
        Next J
    End Sub

    '================================================================================================================================
    Public Sub Set_RT_UserPTX(ByRef sws As GraphDrawing2.DataPoint, ByRef Xo As Double)
        sws.X = Xo
    End Sub

    '================================================================================================================================
    Public Sub Set_RT_UserPTY(ByRef sws As GraphDrawing2.DataPoint, ByRef Yo As Double)
        sws.Y = Yo
    End Sub

    '=========================================================================================================
    Public Function RT_Line_IntersectsLineSegment(ByRef SD As SectionGeometry.RtLine, ByRef p1X As Double, ByRef p1Y As Double, ByRef p2X As Double, ByRef p2Y As Double) As SlabReinforcement.SlabPoint

        Dim TX() As Double = Nothing
        Dim TY() As Double = Nothing

        ' The path needs at least two points before any intersection is tried.
        If SD.xp Is Nothing Then Return Nothing

        If SD.xp.GetUpperBound(0) <= 0 Then Return Nothing

        ' Path_Segment_Intersect_List fills TX and TY; only the first intersection is returned,
        ' with the path's Y stored in the point's Z.
        If Not Path_Segment_Intersect_List(SD.xp, SD.yp, p1X, p1Y, p2X, p2Y, TX, TY) Then Return Nothing
        If TX Is Nothing OrElse TX.GetUpperBound(0) < 0 Then Return Nothing
        Dim nvu As New SlabReinforcement.SlabPoint
        nvu.X = TX(0)
        nvu.Z = TY(0)

        Return nvu

    End Function

    '=========================================================================================================
    Public Sub Recheck_StagePoints_RT_Wall(ByRef Dsxa As List(Of StageListHelpers.StageSettings), ByRef sws As WallData, ByRef gss As WallAnalysis.RetainingWall)

        Dim K, J As Integer
        Dim XLF1, XRT1, XTop1, XBot1 As Double
        Dim PXR As Double
        Dim NPXD As Integer
        Dim NPu, NPb As Integer
        Dim YU As Double
        Dim XV As Double
        Dim xl1, xr1 As Double

        NPXD = Dsxa.Count - 1
        ' Bounding box of the wall nodes: XLF1 ends as the largest X, XRT1 as the smallest X, and
        ' XTop1 and XBot1 as the highest and lowest Y.
        XLF1 = sws.NodeX(0)
        XRT1 = sws.NodeX(0)
        XTop1 = sws.NodeY(0)
        XBot1 = sws.NodeY(0)

        For J = 0 To sws.NodeX.GetUpperBound(0)
            XLF1 = Math.Max(XLF1, sws.NodeX(J))
            XRT1 = Math.Min(XRT1, sws.NodeX(J))
            XTop1 = Math.Max(XTop1, sws.NodeY(J))
            XBot1 = Math.Min(XBot1, sws.NodeY(J))
        Next J

        PXR = gss.X
        ' With a cap, the left-surface end above the wall is placed L1_cap to the right of the
        ' smallest node X instead of at gss.X.
        If sws.UseCap Then PXR = XRT1 + sws.L1_cap

        For K = 0 To NPXD
            ' Only each stage's last LeftSurface point moves. Above the top it goes to PXR, or to
            ' the left wall limit at its elevation when user points give one. Below the bottom it
            ' goes to gss.X, and in between it goes to the left limit, or to gss.X when none is
            ' found.
            NPu = Dsxa(K).LeftSurface.GetUpperBound(0)
            For J = 0 To NPXD
                YU = Dsxa(K).LeftSurface(NPu).Y
                If YU >= XTop1 Then
                    '====================================================
                    Dsxa(K).LeftSurface(NPu).X = PXR
                    '===================================================
                    ' Can the intersection be inside the wall?
                    '===================================================
                    If sws.useUserPTS Then
                        If Find_RT_Xlimits_AtEL(sws, YU, xl1, xr1) Then
                            '=================================================================
                            Dsxa(K).LeftSurface(NPu).X = xl1
                            '=================================================================
                        End If
                    End If
                ElseIf YU < XBot1 Then
                    Dsxa(K).LeftSurface(NPu).X = gss.X
                Else
                    If Find_RT_Xlimits_AtEL(sws, YU, xl1, xr1) Then
                        Dsxa(K).LeftSurface(NPu).X = xl1
                    Else
                        Dsxa(K).LeftSurface(NPu).X = gss.X
                    End If
                End If
            Next J
        Next K

        For K = 0 To NPXD
            NPb = 0
            For J = 0 To NPXD
                NPu = Dsxa(K).LeftSurface.GetUpperBound(0)
                ' Only each stage's first RightSurface point moves: above the top it is placed
                ' 25*17 to the right of the left surface end, below the bottom at the largest node
                ' X, and otherwise at the right wall limit at its elevation.
                YU = Dsxa(K).RightSurface(NPb).Y
                If YU > XTop1 Then
                    XV = Dsxa(K).LeftSurface(NPu).X + 25.0# * 17.0#
                ElseIf YU < XBot1 Then
                    XV = XLF1
                Else
                    ' Find where the limits of the wall in the EL coresponding to the poiners
                    Find_RT_Xlimits_AtEL(sws, Dsxa(K).RightSurface(NPb).Y, xl1, xr1)
                    ' At node 0's elevation, with the left limit on the smallest X, the right
                    ' limit is taken from node 3, so the outline needs at least four nodes.
                    If xl1 = XRT1 AndAlso YU = sws.NodeY(0) Then xr1 = sws.NodeX(3)
                    XV = xr1
                End If

                Dsxa(K).RightSurface(NPb).X = XV

            Next J
        Next K


        For K = 0 To NPXD
            ' Loop over points in the surface u
NextU:
            ' Interior left-surface points at or to the right of the end point are erased one at a
            ' time, and the scan restarts after each erase because indices shift; the end points
            ' themselves are never erased.
            NPu = Dsxa(K).LeftSurface.GetUpperBound(0)
            For J = 1 To NPu - 1
                If Dsxa(K).LeftSurface(J).X >= Dsxa(K).LeftSurface(NPu).X Then
                    SummaryTableBuilder.Erase_SurfacePoint(Dsxa(K), J, True)
                    GoTo NextU
                End If
            Next J
        Next K

        '==================================================
        '  Delete Points in the B Surface
        '==================================================
        For K = 0 To NPXD
            ' Loop over points in the surface b
NextB:
            ' Same pruning for the right surface: interior points at or to the left of its first
            ' point are erased.
            NPb = Dsxa(K).RightSurface.GetUpperBound(0)
            For J = 1 To NPb - 1
                If Dsxa(K).RightSurface(J).X <= Dsxa(K).RightSurface(0).X Then
                    SummaryTableBuilder.Erase_SurfacePoint(Dsxa(K), J, False)
                    GoTo NextB
                End If
            Next J
        Next K
    End Sub

    '=================================================================================================================================
    'Subroutine to set the soil strength along the wall lines
    '=================================================================================================================================
    Public Sub Place_RT_Wal_SoilP(ByRef iStage As Integer, ByVal Layers As BoringHelpers.Boring, ByRef Stage As StageListHelpers.StageSettings,
                                  ByVal gss As WallAnalysis.RetainingWall, ByRef sws As WallData, ByRef Soils As List(Of EarthPressure.SoilLayer2),
                                  ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByVal ISET As Integer, ByRef Section As SummaryTableBuilder.DesignSection,
                                  ByRef UseEqBoring As Boolean, ByRef Project As CountryLookup.ProjectModel)

        Dim NPS As Integer = sws.LineSegments.GetUpperBound(0)
        Dim J, NW, NNS1 As Integer
        Dim P_Soil1 As EarthPressure.SoilLayer2
        Dim JJ As Integer
        ' Divisor for cohesion: a resource value, or Project.GeneralInfo.w when ISET is 3 or more.
        Dim cp_of_Soil As Double = BinaryResources.GetDouble(86)
        Dim RetCS As Boolean = True

        If ISET >= 3 Then cp_of_Soil = Project.GeneralInfo.w

        Dim TempUserBull As New BoringHelpers.Boring(True, True)

        ' Works on a copy of Layers, so equivalent borings generated per point change only
        ' TempUserBull.
        Layers.CopyTo(TempUserBull, True, True)

        For NW = 0 To NPS
            If sws.LineSegments(NW).xp IsNot Nothing Then
                NNS1 = sws.LineSegments(NW).xp.GetUpperBound(0)
                For J = 0 To NNS1
                    If UseEqBoring Then
                        ' When enabled, the boring is regenerated at each point's X before
                        ' sampling, so soil can vary along the wall.
                        Section.SurfaceLines(0).GenerateEquivalentBoringAtX(iStage, sws.LineSegments(NW).xp(J), Section, TempUserBull, Soils, Project)
                    End If
                    P_Soil1 = UnitConversions.SoilAt_XYZ(iStage, sws.LineSegments(NW).xp(J), sws.LineSegments(NW).yp(J), Stage, TempUserBull, gss, Soils, CodeSet, RetCS, Section, True, True, True, Project.Slabs, Project, 0.0#)
                    ' JJ from Is_At_LayerChange decides whether offset samples replace the soil
                    ' found at the point itself.
                    JJ = TempUserBull.Is_At_LayerChange(sws.LineSegments(NW).yp(J))
                    ' Horizontal segment: both sides, i and j, take the point's soil, and where JJ
                    ' exceeds 1 both are resampled an offset below the point. ci, cj, fri and frj
                    ' must already be sized to xp; they are not created here.
                    If sws.LineSegments(NW).yp(0) = sws.LineSegments(NW).yp(NNS1) Then
                        sws.LineSegments(NW).ci(J) = P_Soil1.Cohesion / cp_of_Soil
                        sws.LineSegments(NW).cj(J) = P_Soil1.Cohesion / cp_of_Soil
                        sws.LineSegments(NW).fri(J) = P_Soil1.FrictionAngle
                        sws.LineSegments(NW).frj(J) = P_Soil1.FrictionAngle
                        If JJ > 1 Then
                            P_Soil1 = UnitConversions.SoilAt_XYZ(iStage, sws.LineSegments(NW).xp(J), sws.LineSegments(NW).yp(J) - BinaryResources.GetDouble(241), Stage, TempUserBull, gss, Soils, CodeSet, RetCS, Section, True, True, True, Project.Slabs, Project, 0.0#)
                            sws.LineSegments(NW).ci(J) = P_Soil1.Cohesion / cp_of_Soil
                            sws.LineSegments(NW).cj(J) = P_Soil1.Cohesion / cp_of_Soil
                            sws.LineSegments(NW).fri(J) = P_Soil1.FrictionAngle
                            sws.LineSegments(NW).frj(J) = P_Soil1.FrictionAngle
                        End If
                    Else
                        ' Sloped or vertical segment: JJ of -1 gives both sides the point's soil.
                        ' JJ above 1 splits them, with side i sampled an offset above and side j
                        ' an offset below. For any other JJ nothing is written and earlier values
                        ' stay.
                        If JJ = -1 Then
                            sws.LineSegments(NW).ci(J) = P_Soil1.Cohesion / cp_of_Soil
                            sws.LineSegments(NW).cj(J) = P_Soil1.Cohesion / cp_of_Soil
                            sws.LineSegments(NW).fri(J) = P_Soil1.FrictionAngle
                            sws.LineSegments(NW).frj(J) = P_Soil1.FrictionAngle
                        End If
                        If JJ > 1 Then
                            P_Soil1 = UnitConversions.SoilAt_XYZ(iStage, sws.LineSegments(NW).xp(J), sws.LineSegments(NW).yp(J) + BinaryResources.GetDouble(241), Stage, TempUserBull, gss, Soils, CodeSet, RetCS, Section, True, True, True, Project.Slabs, Project, 0.0#)
                            sws.LineSegments(NW).ci(J) = P_Soil1.Cohesion / cp_of_Soil
                            sws.LineSegments(NW).fri(J) = P_Soil1.FrictionAngle
                            P_Soil1 = UnitConversions.SoilAt_XYZ(iStage, sws.LineSegments(NW).xp(J), sws.LineSegments(NW).yp(J) - BinaryResources.GetDouble(241), Stage, TempUserBull, gss, Soils, CodeSet, RetCS, Section, True, True, True, Project.Slabs, Project, 0.0#)
                            sws.LineSegments(NW).cj(J) = P_Soil1.Cohesion / cp_of_Soil
                            sws.LineSegments(NW).frj(J) = P_Soil1.FrictionAngle
                        End If
                    End If
                Next J
            End If
        Next NW

    End Sub

    ' Zone and analysis kinds. No file gives their numbers: numbered in the order used.
    Public Enum ZType
        ''' <summary>
        ''' The only zone type for which Set_RT_Wall_Lines runs its inclination and xDir-clearing
        ''' passes.
        ''' </summary>
        RiverTrainning
    End Enum
    Public Enum SoilAnalysisType
        RetainingWall_Geo_Geo
    End Enum
End Module
