Partial Friend Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' Writes column i of Cid.WaveLoad only for node indices whose Cid.RES.EL value lies in
        ''' [mintemp, max). Nodes outside that band keep whatever value they already had. Inside the
        ''' band, one of two GeometryHelpers.Find_VALinBetweenX calls is used. Both calls pass the
        ''' pair (Nwater, maxslope), so that pair is shared by the upper and lower pieces. None of
        ''' the ByRef arguments is reassigned here.
        ''' </summary>
        Public Sub ApplyWavePressuresLeft(ByRef i As Integer, ByRef Cid As WallAnalysis.WallSolver, ByRef max As Double, ByRef Nwater As Double, ByRef mintemp As Double, ByRef maxslope As Double, ByRef minslope As Double)

            Dim Nd1 As Integer = Cid.GetNd
            ' The upper bound is inclusive, so Cid.RES.EL and the first dimension of WaveLoad must
            ' both accept index Nd1 as returned by Cid.GetNd.
            For icount = 0 To Nd1

                Dim below As Boolean = Cid.RES.EL(icount) < max
                Dim above As Boolean = Cid.RES.EL(icount) >= mintemp
                ' Both tests are plain comparisons, so the non-short-circuit And is harmless. An
                ' elevation equal to max is excluded and one equal to mintemp is included. If
                ' mintemp is not below max, no node is written.
                If below And above Then
                    ' An elevation exactly at Nwater takes the upper piece, which ends at (max,
                    ' GetDouble(8)). Lower elevations interpolate from (mintemp, minslope).
                    If Cid.RES.EL(icount) >= Nwater Then
                        Cid.WaveLoad(icount, i) = GeometryHelpers.Find_VALinBetweenX(Cid.RES.EL(icount), Nwater, maxslope, max, BinaryResources.GetDouble(8))

                    Else
                        Cid.WaveLoad(icount, i) = GeometryHelpers.Find_VALinBetweenX(Cid.RES.EL(icount), mintemp, minslope, Nwater, maxslope)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Mirror of ApplyWavePressuresLeft with the same band and pieces, but it writes Cid.LoadZ
        ''' instead of Cid.WaveLoad. A change to the band or pieces in one method needs the same
        ''' change in the other.
        ''' </summary>
        Public Sub ApplyWavePressuresRight(ByRef i As Integer, ByRef Cid As WallAnalysis.WallSolver, ByRef max As Double, ByRef Nwater As Double, ByRef mintemp As Double, ByRef maxslope As Double, ByRef minslope As Double)

            Dim Nd1 As Integer = Cid.GetNd
            For icount = 0 To Nd1

                Dim below As Boolean = Cid.RES.EL(icount) < max
                Dim above As Boolean = Cid.RES.EL(icount) >= mintemp
                If below And above Then


                    If Cid.RES.EL(icount) >= Nwater Then

                        Cid.LoadZ(icount, i) = GeometryHelpers.Find_VALinBetweenX(Cid.RES.EL(icount), Nwater, maxslope, max, BinaryResources.GetDouble(8))

                    Else
                        Cid.LoadZ(icount, i) = GeometryHelpers.Find_VALinBetweenX(Cid.RES.EL(icount), mintemp, minslope, Nwater, maxslope)

                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Measures the horizontal length of the slope on profile Zsec between two levels. The
        ''' lower level is Zslope, which lies below Ztop by the smaller of GetDouble(83)*ZtopMax and
        ''' the drop from Ztop to the outer end node. The upper level is ZK = Ztop + dH. Direction
        ''' -1 searches from the first node and any other value from the last. The distance is
        ''' floored at lslopeMin. When eqs is supplied, print must also be non-Nothing, because
        ''' print.Panel is read for every line written.
        ''' </summary>
        Public Shared Function ComputeLslope_TAW(Zsec As GraphDrawing2.DataPoint(),
    Ztop As Double, ZtopMax As Double, dH As Double, lslopeMin As Double,
    Direction As Integer, ByRef eqs As FormulaFormatting.FractionBuilder, ByRef print As ProjectInfoHelper.ProjectInfo2) As Double

            ' Too few nodes or a missing profile returns the larger of lslopeMin and GetDouble(8),
            ' and nothing is written to eqs.
            If Zsec Is Nothing OrElse Zsec.Length < BinaryResources.GetInt(3) Then Return Math.Max(lslopeMin, BinaryResources.GetDouble(8))
            If ZtopMax <= BinaryResources.GetDouble(8) Then Return Math.Max(lslopeMin, BinaryResources.GetDouble(8))

            ' COMPUTED BSLOPE UP
            Dim ZK As Double = Ztop + dH

            ' Compute beginning of slope
            Dim dZslope As Double = 0.0
            Dim Zslope As Double = 0.0
            Dim dZslopeZ As Double = 0.0
            Dim SlopeStart As Double
            Dim ElevationNWater As Double
            If Direction = -1 Then
                ' Example: Ztop 5 and Zsec(0).Y 1 give dZslope 4. If GetDouble(83)*ZtopMax is 2.5,
                ' then dZslopeZ is 2.5 and Zslope is 2.5. If the end node lies above Ztop, dZslope
                ' is negative and Zslope rises above Ztop.
                dZslope = Ztop - Zsec(0).Y
                dZslopeZ = System.Math.Min(BinaryResources.GetDouble(83) * ZtopMax, dZslope)
                Zslope = Ztop - dZslopeZ ' z of the beginning of the slope

                ' END OF SLOPE
                SlopeStart = FindIntersectionFromLeft(Zsec, Zslope)
                ' When no segment reaches Zslope, the start falls back to the X of the end node
                ' the search began from.
                If Double.IsNaN(SlopeStart) Then SlopeStart = Zsec(0).X
                ElevationNWater = FindIntersectionFromLeft(Zsec, ZK)
                ' When ZK is never reached, the far end node is used instead, so the measured
                ' length spans to the opposite end of the profile.
                If Double.IsNaN(ElevationNWater) Then ElevationNWater = Zsec(Zsec.Length - 1).X
            Else
                dZslope = Ztop - Zsec(Zsec.Length - 1).Y
                dZslopeZ = System.Math.Min(BinaryResources.GetDouble(83) * ZtopMax, dZslope)
                Zslope = Ztop - dZslopeZ ' z of the beginning of the slope

                'INTERSECTION PT WITH Z
                SlopeStart = FindIntersectionFromRight(Zsec, Zslope)
                If Double.IsNaN(SlopeStart) Then SlopeStart = Zsec(Zsec.Length - 1).X
                ElevationNWater = FindIntersectionFromRight(Zsec, ZK)
                If Double.IsNaN(ElevationNWater) Then ElevationNWater = Zsec(0).X
            End If
            ' The absolute value makes the length independent of the search direction and of the X
            ' ordering of the nodes.
            Dim DX As Double = Math.Abs(ElevationNWater - SlopeStart)

            If eqs IsNot Nothing Then
                eqs.Add_SimpleEqual(TextDecoder.Decode("", 59422), TextDecoder.Decode("", 60371), CStr(Math.Round(SlopeStart, BinaryResources.GetInt(2))), print.Panel & TextDecoder.Decode("", 61152) & CStr(Math.Round(Zslope, BinaryResources.GetInt(2))))
                eqs.Add_SimpleEqual(TextDecoder.Decode("", 59422), TextDecoder.Decode("", 59728), CStr(Math.Round(ElevationNWater, BinaryResources.GetInt(2))), print.Panel & TextDecoder.Decode("", 59564) & CStr(Math.Round(ZK, BinaryResources.GetInt(2))))
                eqs.Add_TwoParameterSubtract(TextDecoder.Decode("", 63121), TextDecoder.Decode("", 60395), TextDecoder.Decode("", 62932), "", TextDecoder.Decode("", 57629), "", CStr(Math.Round(DX, BinaryResources.GetInt(2))), print.Panel & TextDecoder.Decode("", 57520))
            End If
            ' lslopeMin acts only as a floor; a longer measured slope is returned unchanged.
            Dim lslope As Double = Math.Max(DX, lslopeMin)
            If eqs IsNot Nothing Then
                eqs.Add_TwoParameterMaxComma(TextDecoder.Decode("", 60543), TextDecoder.Decode("", 61732), TextDecoder.Decode("", 63121), TextDecoder.Decode("", 60395), TextDecoder.Decode("", 62988), TextDecoder.Decode("", 60072), CStr(Math.Round(lslope, BinaryResources.GetInt(2))), print.Panel)
            End If
            Return lslope

        End Function


        ''' <summary>
        ''' Returns the X at which the first non-flat segment, counted from node 0, reaches levelZ,
        ''' by linear interpolation. Example: p0 (0,0), p1 (4,2), levelZ 1 gives 0 + 1*4/2 = 2. The
        ''' bounds tests are inclusive, so a level exactly on a shared node is matched by the
        ''' earlier segment. With no match it returns GetDouble(678); ComputeLslope_TAW and
        ''' ComputeLberm_TAW test such results with Double.IsNaN and substitute an end-node X.
        ''' </summary>
        Public Shared Function FindIntersectionFromLeft(ByVal Zsec() As GraphDrawing2.DataPoint, ByVal levelZ As Double) As Double
            For i = 0 To Zsec.Length - BinaryResources.GetInt(3) ' don't use last segment -> riser

                Dim p0 As GraphDrawing2.DataPoint = Zsec(i)
                Dim p1 As GraphDrawing2.DataPoint = Zsec(i + 1)

                ' Skipping segments whose rise is below GetDouble(677) also keeps the
                ' interpolation below from dividing by a near-zero dY.
                If Not (Math.Abs(p1.Y - p0.Y) < BinaryResources.GetDouble(677)) Then
                    If (p0.Y <= levelZ AndAlso p1.Y >= levelZ) OrElse (p0.Y >= levelZ AndAlso p1.Y <= levelZ) Then
                        ' Linear interpolation
                        Return p0.X + (levelZ - p0.Y) * (p1.X - p0.X) / (p1.Y - p0.Y)
                    End If
                End If
            Next
            Return BinaryResources.GetDouble(678)
        End Function
        ''' <summary>
        ''' List overload with the same bounds, tolerance and fallback as the array version; the two
        ''' must be kept identical.
        ''' </summary>
        Public Shared Function FindIntersectionFromLeft(ByVal Zsec As List(Of GraphDrawing2.DataPoint), ByVal levelZ As Double) As Double
            For i = 0 To Zsec.Count - BinaryResources.GetInt(3) ' don't use last segment -> riser

                Dim p0 As GraphDrawing2.DataPoint = Zsec(i)
                Dim p1 As GraphDrawing2.DataPoint = Zsec(i + 1)

                If Not (Math.Abs(p1.Y - p0.Y) < BinaryResources.GetDouble(677)) Then
                    If (p0.Y <= levelZ AndAlso p1.Y >= levelZ) OrElse (p0.Y >= levelZ AndAlso p1.Y <= levelZ) Then
                        ' Linear interpolation
                        Return p0.X + (levelZ - p0.Y) * (p1.X - p0.X) / (p1.Y - p0.Y)
                    End If
                End If
            Next
            Return BinaryResources.GetDouble(678)
        End Function

        ''' <summary>
        ''' Walks from the last node down, pairing each node with its left neighbour, so it returns
        ''' the crossing nearest the end of the profile. These bounds cover every segment, including
        ''' the last one. The formula is anchored at the right-hand node but gives the same X as the
        ''' left scan would for the same segment.
        ''' </summary>
        Public Shared Function FindIntersectionFromRight(ByVal Zsec() As GraphDrawing2.DataPoint, ByVal levelZ As Double) As Double
            For i As Integer = Zsec.Length - 1 To 1 Step -1

                Dim p0 As GraphDrawing2.DataPoint = Zsec(i)
                Dim p1 As GraphDrawing2.DataPoint = Zsec(i - 1)

                If Not (Math.Abs(p1.Y - p0.Y) < BinaryResources.GetDouble(677)) Then
                    If (p0.Y <= levelZ AndAlso p1.Y >= levelZ) OrElse (p0.Y >= levelZ AndAlso p1.Y <= levelZ) Then
                        ' Linear interpolation
                        Return p0.X + (levelZ - p0.Y) * (p1.X - p0.X) / (p1.Y - p0.Y)
                    End If
                End If
            Next
            Return BinaryResources.GetDouble(678)
        End Function
        ''' <summary>
        ''' List overload of FindIntersectionFromRight; keep it in step with the array version.
        ''' </summary>
        Public Shared Function FindIntersectionFromRight(ByVal Zsec As List(Of GraphDrawing2.DataPoint), ByVal levelZ As Double) As Double
            For i As Integer = Zsec.Count - 1 To 1 Step -1

                Dim p0 As GraphDrawing2.DataPoint = Zsec(i)
                Dim p1 As GraphDrawing2.DataPoint = Zsec(i - 1)

                If Not (Math.Abs(p1.Y - p0.Y) < BinaryResources.GetDouble(677)) Then
                    If (p0.Y <= levelZ AndAlso p1.Y >= levelZ) OrElse (p0.Y >= levelZ AndAlso p1.Y <= levelZ) Then
                        ' Linear interpolation
                        Return p0.X + (levelZ - p0.Y) * (p1.X - p0.X) / (p1.Y - p0.Y)
                    End If
                End If
            Next
            Return BinaryResources.GetDouble(678)
        End Function

        ''' <summary>
        ''' Returns Atan(dz/dx) in radians for the first segment, scanning from node 0, whose X
        ''' range contains levelX. A near-vertical segment, or no containing segment, returns
        ''' GetDouble(678).
        ''' </summary>
        Private Shared Function FindSlopeAngleFromLeft(ByVal Zsec() As GraphDrawing2.DataPoint, ByVal levelX As Double) As Double
            For i = 0 To Zsec.Length - BinaryResources.GetInt(3) ' don't use last segment -> riser

                Dim p0 As GraphDrawing2.DataPoint = Zsec(i)
                Dim p1 As GraphDrawing2.DataPoint = Zsec(i + 1)

                If (p0.X <= levelX AndAlso p1.X >= levelX) OrElse (p0.X >= levelX AndAlso p1.X <= levelX) Then
                    Dim dx = p1.X - p0.X
                    Dim dz = p1.Y - p0.Y
                    If Math.Abs(dx) < BinaryResources.GetDouble(677) Then Return BinaryResources.GetDouble(678)
                    Return Math.Atan(dz / dx)
                End If
            Next
            Return BinaryResources.GetDouble(678)
        End Function
        ''' <summary>
        ''' Same as FindSlopeAngleFromLeft but scanning from the last node. Swapping p0 and p1 flips
        ''' the signs of both dx and dz, so a given segment yields the same angle; only which
        ''' segment is found first can differ.
        ''' </summary>
        Private Shared Function FindSlopeAngleFromRight(ByVal Zsec() As GraphDrawing2.DataPoint, ByVal levelX As Double) As Double
            For i As Integer = Zsec.Length - 1 To 1 Step -1

                Dim p0 As GraphDrawing2.DataPoint = Zsec(i)
                Dim p1 As GraphDrawing2.DataPoint = Zsec(i - 1)

                If (p0.X <= levelX AndAlso p1.X >= levelX) OrElse (p0.X >= levelX AndAlso p1.X <= levelX) Then
                    Dim dx = p1.X - p0.X
                    Dim dz = p1.Y - p0.Y
                    If Math.Abs(dx) < BinaryResources.GetDouble(677) Then Return BinaryResources.GetDouble(678)
                    Return Math.Atan(dz / dx)
                End If
            Next
            Return BinaryResources.GetDouble(678)
        End Function


        ''' <summary>
        ''' Finds a berm elevation zPL near levelZ with FindHorizontalBermCenter. It then returns
        ''' the horizontal distance between the points where the profile reaches zPL - lslope and
        ''' zPL + lslope, so lslope is used here as a vertical offset. Missing input, a non-positive
        ''' lslope or no berm candidate returns GetDouble(8) without writing to eqs.
        ''' </summary>
        Public Shared Function ComputeLberm_TAW(Zsec As GraphDrawing2.DataPoint(),
    ByVal levelZ As Double, ByVal lslope As Double, ByVal Direction As Integer,
    ByRef eqs As FormulaFormatting.FractionBuilder, ByRef print As ProjectInfoHelper.ProjectInfo2) As Double

            If Zsec Is Nothing OrElse Zsec.Length < BinaryResources.GetInt(3) Then Return BinaryResources.GetDouble(8)
            If lslope <= BinaryResources.GetDouble(8) Then Return BinaryResources.GetDouble(8)
            Dim zPL As Double = FindHorizontalBermCenter(Zsec, levelZ, Direction, BinaryResources.GetDouble(97))
            If Double.IsNaN(zPL) Then Return BinaryResources.GetDouble(8)

            Dim Z1 As Double = zPL - lslope
            Dim Z2 As Double = zPL + lslope
            ' Nothing assigned to a Double gives 0. Both values are overwritten in either branch
            ' below.
            Dim X1 As Double = Nothing
            Dim X2 As Double = Nothing

            If Direction = -1 Then
                X1 = FindIntersectionFromLeft(Zsec, Z1)
                X2 = FindIntersectionFromLeft(Zsec, Z2)
                ' Fallbacks mirror ComputeLslope_TAW: the lower level falls back to the start node
                ' of the search and the upper level to the far end node.
                If Double.IsNaN(X1) Then X1 = Zsec(0).X
                If Double.IsNaN(X2) Then X2 = Zsec(Zsec.Length - 1).X
            Else
                X1 = FindIntersectionFromRight(Zsec, Z1)
                X2 = FindIntersectionFromRight(Zsec, Z2)
                If Double.IsNaN(X1) Then X1 = Zsec(Zsec.Length - 1).X
                If Double.IsNaN(X2) Then X2 = Zsec(0).X
            End If
            Dim DX As Double = Math.Abs(X2 - X1)
            If eqs IsNot Nothing Then
                eqs.Add_SimpleEqual(TextDecoder.Decode("", 62031), TextDecoder.Decode("", 62857), CStr(Math.Round(X1, BinaryResources.GetInt(2))), print.Panel & TextDecoder.Decode("", 60327) & CStr(Math.Round(Z1, BinaryResources.GetInt(2))))
                eqs.Add_SimpleEqual(TextDecoder.Decode("", 62031), TextDecoder.Decode("", 58975), CStr(Math.Round(X2, BinaryResources.GetInt(2))), print.Panel & TextDecoder.Decode("", 61740) & CStr(Math.Round(Z2, BinaryResources.GetInt(2))))
                eqs.Add_TwoParameterSubtract(TextDecoder.Decode("", 63644), TextDecoder.Decode("", 63199), TextDecoder.Decode("", 58485), "", TextDecoder.Decode("", 58999), "", CStr(Math.Round(DX, BinaryResources.GetInt(2))), print.Panel & TextDecoder.Decode("", 60374))
            End If
            Return Math.Abs(DX)
        End Function

        ''' <summary>
        ''' Scores each segment in the left-scan range and returns the elevation, built from its end
        ''' Ys, of the best one. The value called angle is GetDouble(9) divided by the absolute
        ''' gradient, so flatter segments get larger values. Vertical and near-flat segments get the
        ''' fixed values GetDouble(8) and GetDouble(2983). Segments whose value is below
        ''' SlopeAngleMin are skipped. If every segment is skipped, the result is the GetDouble(678)
        ''' start value, which ComputeLberm_TAW tests with Double.IsNaN.
        ''' </summary>
        Private Shared Function FindHorizontalBermCenter(ByVal Zsec() As GraphDrawing2.DataPoint, ByVal Nwater As Double, ByVal Direction As Integer,
                                                         Optional ByVal SlopeAngleMin As Double = 20.0) As Double

            Dim BestZ As Double = BinaryResources.GetDouble(678)
            Dim BestValue As Double = BinaryResources.GetDouble(683)

            For i As Integer = 0 To Zsec.Length - BinaryResources.GetInt(3) ' don't use last segment -> riser

                Dim p0 As GraphDrawing2.DataPoint = Zsec(i)
                Dim p1 As GraphDrawing2.DataPoint = Zsec(i + 1)

                Dim dx = p1.X - p0.X
                Dim dz = p1.Y - p0.Y

                Dim angle As Double

                If Math.Abs(dx) < BinaryResources.GetDouble(677) Then
                    angle = BinaryResources.GetDouble(8)
                Else
                    Dim slope As Double = dz / dx
                    If Math.Abs(slope) < BinaryResources.GetDouble(677) Then
                        angle = BinaryResources.GetDouble(2983)
                    Else
                        angle = (BinaryResources.GetDouble(9) / Math.Abs(slope))
                    End If
                End If

                If angle < SlopeAngleMin Then Continue For
                Dim z As Double = (p0.Y + p1.Y) / BinaryResources.GetDouble(PowerExponent)
                ' WDz shrinks as the segment's elevation moves away from Nwater, so among equally
                ' flat segments the one closest to Nwater wins.
                Dim WDz As Double = BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) + Math.Abs(z - Nwater)) ' oddaljenost tock od WL

                ' SC0 caps the flatness contribution at GetDouble(9), so beyond that cap only the
                ' distance from Nwater separates candidates.
                Dim SC0 As Double = Math.Min(angle / BinaryResources.GetDouble(87), BinaryResources.GetDouble(9))
                Dim LO As Double = WDz * SC0
                ' The strict comparison keeps the earliest segment when scores tie.
                If LO > BestValue Then BestValue = LO : BestZ = z
            Next
            Return BestZ
        End Function
        ''' <summary>
        ''' Sums the horizontal lengths of sufficiently flat segments, clipped to an elevation
        ''' corridor around zw. The corridor runs from GetDouble(PowerExponent)*h below zw to the
        ''' larger of dzwall and GetDouble(8) above it. The sum is then bounded by lslopeWaveRunUp
        ''' below and by LS_max, which grows with Hm0 squared, above.
        ''' </summary>
        Public Shared Function WaveRunUp_ComputeLslope_C683(ByVal Zsec() As GraphDrawing2.DataPoint,
                                  ByVal zw As Double,
                                  ByVal h As Double,
                                  ByVal Hm0 As Double,
                                  ByVal dzwall As Double,
                                  ByVal lslopeWaveRunUp As Double) As Double
            'Slope L Compute

            If Zsec Is Nothing OrElse Zsec.Length < BinaryResources.GetInt(3) Then
                Return Math.Max(lslopeWaveRunUp, BinaryResources.GetDouble(8))
            End If
            If h <= BinaryResources.GetDouble(8) Then
                Return Math.Max(lslopeWaveRunUp, BinaryResources.GetDouble(8))
            End If
            If Hm0 <= BinaryResources.GetDouble(8) Then
                Return Math.Max(lslopeWaveRunUp, BinaryResources.GetDouble(8))
            End If

            Dim CorridorMin As Double = zw - BinaryResources.GetDouble(PowerExponent) * h
            Dim CorridorMax As Double = zw + Math.Max(dzwall, BinaryResources.GetDouble(8))
            Dim lramp As Double = BinaryResources.GetDouble(8)

            For i As Integer = 0 To Zsec.Length - BinaryResources.GetInt(3)
                Dim p0 As GraphDrawing2.DataPoint = Zsec(i)
                Dim p1 As GraphDrawing2.DataPoint = Zsec(i + 1)
                Dim zmn As Double = Math.Min(p0.Y, p1.Y)

                ' Segments lying wholly below or wholly above the corridor contribute nothing.
                If Math.Max(p0.Y, p1.Y) < CorridorMin OrElse zmn > CorridorMax Then Continue For

                Dim dx As Double = p1.X - p0.X
                Dim dz As Double = p1.Y - p0.Y
                Dim slopeAngle As Double

                ' This scan uses GetDouble(806) as its near-zero tolerance, whereas the other
                ' profile scans use GetDouble(677).
                If Math.Abs(dx) < BinaryResources.GetDouble(806) Then
                    slopeAngle = BinaryResources.GetDouble(8)
                Else
                    Dim slope As Double = dz / dx
                    If Math.Abs(slope) < BinaryResources.GetDouble(806) Then
                        slopeAngle = BinaryResources.GetDouble(2983)
                    Else
                        slopeAngle = BinaryResources.GetDouble(9) / Math.Abs(slope)
                    End If
                End If

                If slopeAngle < BinaryResources.GetDouble(96) Then Continue For

                Dim SegL As Double = 0.0
                Dim q0 As GraphDrawing2.DataPoint = p0
                Dim q1 As GraphDrawing2.DataPoint = p1

                ' Each endpoint outside the corridor is moved to the corridor edge it passed,
                ' using the X where InterpY places that elevation. Example: p0 (0,-3), p1 (6,3)
                ' and corridor [-1,2] give q0 at X 2 and q1 at X 5, so SegL is 3.
                If q0.Y < CorridorMin OrElse q0.Y > CorridorMax Then q0 = InterpY(p0, p1, Math.Max(CorridorMin, Math.Min(CorridorMax, q0.Y)))
                If q1.Y < CorridorMin OrElse q1.Y > CorridorMax Then q1 = InterpY(p0, p1, Math.Max(CorridorMin, Math.Min(CorridorMax, q1.Y)))
                SegL = Math.Abs(q1.X - q0.X) ' SEGMENT LENGTH TO BE USED

                lramp += SegL


            Next

            Dim LS_up As Double = BinaryResources.GetDouble(1642) * Hm0 * Hm0 / BinaryResources.GetDouble(397)
            Dim LS_max As Double = BinaryResources.GetDouble(1) * LS_up


            lramp = Math.Max(lramp, lslopeWaveRunUp)
            ' The cap is applied after the floor, so LS_max wins whenever it is smaller than
            ' lslopeWaveRunUp.
            lramp = Math.Min(lramp, LS_max)
            Return lramp
        End Function

        ''' <summary>
        ''' Combines kh from WaveRunUp_kHBerm_C683 and kb from WaveRunUp_kBBerm as kred =
        ''' GetDouble(9) - kb*(GetDouble(9) - kh). The kHBerm call receives beta as its wave height
        ''' and kbup as its run-up length. kHBerm returns 0 unless the berm is breaking and both
        ''' inputs are positive. Otherwise it returns 0.5 - 0.5*cos(3.14*ratio), with ratio =
        ''' min(|Velocity|/L, 1); L is kbup when Velocity &gt;= 0 and 4*beta otherwise. For example,
        ''' ratio 0.5 gives about 0.5.
        ''' </summary>
        Public Shared Function WaveRunUp_gamma_Berm(ByRef info As BermDimensions, ByRef depth As Double, ByRef beta As Double, ByRef kbup As Double, ByRef eqs As FormulaFormatting.FractionBuilder, ByRef print As ProjectInfoHelper.ProjectInfo2) As Double
            Dim kh As Double = WaveRunUp_kHBerm_C683(info, beta, kbup, eqs, print)
            Dim kb As Double = WaveRunUp_kBBerm(info, depth, eqs, print)
            Dim kred As Double = BinaryResources.GetDouble(9) - kb * (BinaryResources.GetDouble(9) - kh)
            kred = Math.Min(kred, BinaryResources.GetDouble(9))
            ' The upper clamp runs first and the lower clamp second, so GetDouble(111) is the
            ' value that holds if the two bounds ever conflict.
            kred = Math.Max(kred, BinaryResources.GetDouble(111))
            If eqs IsNot Nothing Then eqs.Add_SimpleEqual(GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61711), TextDecoder.Decode("", 62989) & CStr(Math.Round(kred, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62686))

            Return kred

        End Function

        ''' <summary>
        ''' ComputeBermInputs stores the terrace breadth in info.Height, so kB relates that breadth
        ''' to depth. Non-breaking berms and a depth at or below GetDouble(8) return GetDouble(8)
        ''' before eqs is touched.
        ''' </summary>
        Public Shared Function WaveRunUp_kBBerm(ByVal info As BermDimensions,
            ByVal depth As Double,
            ByRef eqs As FormulaFormatting.FractionBuilder, ByRef print As ProjectInfoHelper.ProjectInfo2) As Double

            Dim kB As Double

            If Not info.IsBreaking Then
                Return BinaryResources.GetDouble(8) ' no berm
            End If

            If depth <= BinaryResources.GetDouble(8) Then
                Return BinaryResources.GetDouble(8)
            End If

            Dim Bprim As Double = info.Height
            If Bprim < BinaryResources.GetDouble(8) Then Bprim = BinaryResources.GetDouble(8)
            ' Capping Bprim at depth keeps the ratio at or below one before the explicit clamp.
            ' Example: Height 3 and depth 2 give Bprim 2 and ratioB 1.
            If Bprim > depth Then Bprim = depth

            Dim ratioB As Double = Bprim / depth
            If ratioB < BinaryResources.GetDouble(8) Then ratioB = BinaryResources.GetDouble(8)
            If ratioB > BinaryResources.GetDouble(9) Then ratioB = BinaryResources.GetDouble(9)

            kB = ratioB

            ' print.Panel is read here, so print must be non-Nothing whenever eqs is supplied.
            If eqs IsNot Nothing Then eqs.Add_TwoParameterMinComma(TextDecoder.Decode("", 61228), TextDecoder.Decode("", 60385), TextDecoder.Decode("", 61228), TextDecoder.Decode("", 58830), TextDecoder.Decode("", 59724), TextDecoder.Decode("", 60054), CStr(Math.Round(Bprim, BinaryResources.GetInt(2))), print.Panel)
            If eqs IsNot Nothing Then eqs.Add_FractionSimple(TextDecoder.Decode("", 57856), TextDecoder.Decode("", 60385), TextDecoder.Decode("", 61228), TextDecoder.Decode("", 60385), TextDecoder.Decode("", 59724), TextDecoder.Decode("", 60054), CStr(Math.Round(kB, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59360))
            Return kB
        End Function

    End Class


End Module
