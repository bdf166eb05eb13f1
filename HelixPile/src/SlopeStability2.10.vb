' Resolves staged loads for the slope analysis by integrating a linearly varying strip load over
' the part of its line that lies inside a bearing area, and by widening a Y range to cover the
' out-of-plane extent of point or vehicle loads. Qy_StripLoad clips the load line to the area
' between x = X0 and X1 and, for non-surface loads, between a lower line z0–z1 and an upper line
' Y0–Y1. It interpolates the intensity at the clipped ends and returns the trapezoid area scaled
' by Rem3. The two Y-limit routines only ever widen the caller's Ymin and Ymax, so a caller can
' seed them and run both in turn to build one envelope.
Partial Module SlopeStability2
#Region "Modal Loading Stuff"

    ''' <summary>
    ''' An inactive load at stage i yields zero. The clipped end intensities come back through the
    ''' ByRef LoadPlotfxmin and LoadPlotfxmax, and every path ends at NextStep, where the result is
    ''' scaled by Rem3.
    ''' </summary>
    Function Qy_StripLoad(ByRef i As Integer, ByRef Ac As SurchargeCalculations.Surcharge, ByRef X0 As Double, ByRef z0 As Double, ByRef X1 As Double, ByRef z1 As Double, ByRef Y0 As Double, ByRef Y1 As Double,
                          ByRef Stage As StageListHelpers.StageSettings, ByRef Wall As WallAnalysis.RetainingWall, ByRef LoadPlotfxmin As Double, ByRef LoadPlotfxmax As Double, ByRef Rem3 As Double, ByRef Project As CountryLookup.ProjectModel) As Double
        Qy_StripLoad = 0.0#
        If Ac.IsActive(i) Then
            Dim Sreduc, Sreducz, UpperSlope, LowerSlope, xmin, xmax, ymin, ymax, P1, P2, Length As Double
            ' Stays -1 until a point is found, then becomes 0 and then 1; reaching 1 means two
            ' clip points are known and integration can start.
            Dim NoPointPlot As Double = -1.0#       'index of the last point found inside the bearing area
            Dim BpPoints = New Double(2) {}
            Dim BpLoadLine = New Double(2) {}
            Dim PointLine = New Double(2) {}
            Dim PointLinez = New Double(2) {}

            '   Determine scope of loading lines
            If Ac.IsSurface Then
                ' Skips load lines lying wholly left of the pad; the next test skips those lying
                ' wholly right of it.
                If Not (Ac.GetX(0) < X0 And Ac.GetX(1) <= Math.Min(X0, X1)) Then
                    If Not (Ac.GetX(0) >= Math.Max(X1, X0) And Ac.GetX(1) > X1) Then
                        ' Sreduc is the intensity change per unit x, used to interpolate the load
                        ' wherever an end is clipped to X0 or X1.
                        Sreduc = (Ac.GetStageZ(1, i) - Ac.GetStageZ(0, i)) / (Ac.GetX(1) - Ac.GetX(0))
                        Sreducz = (Ac.GetZ(1, i) - Ac.GetZ(0, i)) / (Ac.GetX(1) - Ac.GetX(0))

                        If Ac.GetX(0) < Ac.GetX(1) Then     'load line spans the whole bearing pad
                            ' Example: pad 0..4, load from x = -2 (intensity 10) to x = 6
                            ' (intensity 18) gives Sreduc 1, so the ends read 12 at x = 0 and 16
                            ' at x = 4.
                            If Ac.GetX(0) < X0 And Ac.GetX(1) > X1 Then
                                xmin = X0
                                LoadPlotfxmin = Ac.GetStageZ(0, i) + Sreduc * (X0 - Ac.GetX(0))
                                xmax = X1
                                LoadPlotfxmax = Ac.GetStageZ(0, i) + Sreduc * (xmax - Ac.GetX(0))
                                GoTo CalcLoad
                            End If
                        ElseIf Ac.GetX(1) < X0 And Ac.GetX(0) > X1 Then
                            xmin = X0
                            LoadPlotfxmin = Ac.GetStageZ(0, i) + Sreduc * (X0 - Ac.GetX(0))
                            xmax = X1
                            LoadPlotfxmax = Ac.GetStageZ(0, i) + Sreduc * (xmax - Ac.GetX(0))
                            GoTo CalcLoad
                        End If

                        ' The start point lies on the pad, so its own intensity is used and only
                        ' the end point is clipped to whichever pad edge it passes.
                        If Ac.GetX(0) >= X0 And Ac.GetX(0) <= X1 Then
                            xmin = Ac.GetX(0)
                            LoadPlotfxmin = Ac.GetStageZ(0, i)
                            If Ac.GetX(1) >= X0 And Ac.GetX(1) <= X1 Then
                                xmax = Ac.GetX(1)
                                LoadPlotfxmax = Ac.GetStageZ(1, i)
                                GoTo CalcLoad
                            End If
                            If Ac.GetX(1) > X1 Then
                                xmax = X1
                                LoadPlotfxmax = LoadPlotfxmin + Sreduc * (xmax - xmin)         'determines the load at right boundary of bearing pad
                                GoTo CalcLoad
                            End If
                            If Ac.GetX(1) < X0 Then
                                xmax = X0
                                LoadPlotfxmax = LoadPlotfxmin + Sreduc * (xmax - xmin)
                                GoTo CalcLoad
                            End If
                        End If

                        ' Only the end point lies on the pad; the start is clipped to the edge it
                        ' lies beyond and its intensity is taken back from the end's value.
                        If Ac.GetX(1) >= X0 And Ac.GetX(1) <= X1 Then
                            xmax = Ac.GetX(1)
                            LoadPlotfxmax = Ac.GetStageZ(1, i)
                            If Ac.GetX(0) > X1 Then
                                xmin = X1
                                LoadPlotfxmin = LoadPlotfxmax + Sreduc * (xmin - xmax)
                                GoTo CalcLoad
                            ElseIf Ac.GetX(0) < X0 Then
                                xmin = X0
                                LoadPlotfxmin = LoadPlotfxmax + Sreduc * (xmin - xmax)
                                GoTo CalcLoad
                            End If
                        End If
                        ' Combinations not matched above add no load.
                        GoTo NextStep
CalcLoad:               'Analyzes the bearing pad with the new starting and ending points determined above
                        ' The length is the chord of the ground surface between the clipped ends,
                        ' so a sloping surface carries more load than the bare x width; with a
                        ' flat surface the example above gives (12 + 16) * 4 / 2 = 56.
                        ymin = SurfaceCalculations.Y_Surface(i, xmin, Stage, Wall, Project, False)
                        ymax = SurfaceCalculations.Y_Surface(i, xmax, Stage, Wall, Project, False)
                        Length = Math.Sqrt(Math.Pow(xmin - xmax, 2) + Math.Pow(ymin - ymax, 2))
                        Qy_StripLoad = (LoadPlotfxmin + LoadPlotfxmax) * Length / 2.0#
                    End If
                End If
            ElseIf Not Ac.IsSurface Then
                ' Slopes of the upper and lower band boundaries, used to get the band limits at
                ' any x.
                UpperSlope = (Y1 - Y0) / (X1 - X0)
                LowerSlope = (z1 - z0) / (X1 - X0)
                ' For a vertical load line the integration runs along z, so Sreduc here is the
                ' intensity change per unit z.
                If Ac.GetX(0) = Ac.GetX(1) Then     'vertical load line
                    Sreduc = (Ac.GetStageZ(1, i) - Ac.GetStageZ(0, i)) / (Ac.GetZ(1, i) - Ac.GetZ(0, i))
                    If X0 <= Ac.GetX(0) And Ac.GetX(0) <= X1 Then
                        P1 = Y0 + UpperSlope * (Ac.GetX(0) - X0)   'upper boundary of the bearing area
                        P2 = z0 + LowerSlope * (Ac.GetX(0) - X0)   'lower boundary of the bearing area
                        ' Both ends above the upper limit, or in the next test both below the
                        ' lower limit, means the line never enters the band.
                        If Ac.GetZ(0, i) >= P1 And Ac.GetZ(1, i) >= P1 Then
                            Qy_StripLoad = 0.0#
                            GoTo NextStep
                        End If
                        If Ac.GetZ(0, i) <= P2 And Ac.GetZ(1, i) <= P2 Then
                            Qy_StripLoad = 0.0#
                            GoTo NextStep
                        End If
                        If P2 <= Ac.GetZ(0, i) And Ac.GetZ(0, i) <= P1 Then
                            '          if the entire load line is inside the bearing area, then fully integrate
                            If P2 <= Ac.GetZ(1, i) And Ac.GetZ(1, i) <= P1 Then
                                ' Example: band 0..5, load from z = 2 (intensity 10) to z = 4
                                ' (intensity 12) lies fully inside, giving 2 * 22 / 2 = 22.
                                Qy_StripLoad = Math.Abs(Ac.GetZ(0, i) - Ac.GetZ(1, i)) * (Ac.GetStageZ(0, i) + Ac.GetStageZ(1, i)) / 2.0#
                                GoTo NextStep
                            End If
                            If Ac.GetZ(1, i) > P1 Then
                                ' The end leaves through the top, so the load is cut at P1; with z
                                ' from 2 to 8 and intensities 10 to 16, P1 = 5 reads 13 and the
                                ' result is (10 + 13) * 3 / 2 = 34.5.
                                LoadPlotfxmax = Sreduc * (P1 - Ac.GetZ(0, i)) + Ac.GetStageZ(0, i)
                                Qy_StripLoad = (Ac.GetStageZ(0, i) + LoadPlotfxmax) * Math.Abs(P1 - Ac.GetZ(0, i)) / 2.0#
                                GoTo NextStep
                            End If
                            If Ac.GetZ(1, i) < P2 Then
                                LoadPlotfxmax = Sreduc * (P2 - Ac.GetZ(0, i)) + Ac.GetStageZ(0, i)
                                Qy_StripLoad = (Ac.GetStageZ(0, i) + LoadPlotfxmax) * Math.Abs(P2 - Ac.GetZ(0, i)) / 2.0#
                            End If
                            GoTo NextStep
                        End If
                        ' The start point is outside the band, so its load is interpolated at the
                        ' limit it lies beyond and integrated up to the end point, or up to the
                        ' other limit when the end point lies beyond that one.
                        LoadPlotfxmax = Ac.GetStageZ(1, i)
                        ' Start above the band.
                        If Ac.GetZ(0, i) > P1 Then
                            LoadPlotfxmin = Sreduc * (P1 - Ac.GetZ(0, i)) + Ac.GetStageZ(0, i)
                            If Ac.GetZ(1, i) < P2 Then
                                LoadPlotfxmax = Sreduc * (P2 - Ac.GetZ(0, i)) + Ac.GetStageZ(0, i)
                                ' When the end lies beyond the opposite limit, the line crosses
                                ' the full band height, so both intensities are interpolated at P1
                                ' and P2.
                                Qy_StripLoad = (LoadPlotfxmin + LoadPlotfxmax) * Math.Abs(P1 - P2) / 2.0#
                                GoTo NextStep
                            End If
                            Qy_StripLoad = (LoadPlotfxmin + LoadPlotfxmax) * Math.Abs(P1 - Ac.GetZ(1, i)) / 2.0#
                            GoTo NextStep
                        End If
                        If Ac.GetZ(0, i) < P2 Then
                            LoadPlotfxmin = Sreduc * (P2 - Ac.GetZ(0, i)) + Ac.GetStageZ(0, i)
                            If Ac.GetZ(1, i) > P1 Then
                                LoadPlotfxmax = Sreduc * (P1 - Ac.GetZ(0, i)) + Ac.GetStageZ(0, i)
                                Qy_StripLoad = (LoadPlotfxmin + LoadPlotfxmax) * Math.Abs(P1 - P2) / 2.0#
                                GoTo NextStep
                            End If
                            Qy_StripLoad = (LoadPlotfxmin + LoadPlotfxmax) * Math.Abs(P2 - Ac.GetZ(1, i)) / 2.0#
                        End If
                        ' Every vertical line at an x between X0 and X1 finishes here; one outside
                        ' that range falls through to the general case below.
                        GoTo NextStep
                    End If
                End If

                ' For a sloped load line, intensity is interpolated per unit x along the line.
                Sreduc = (Ac.GetStageZ(1, i) - Ac.GetStageZ(0, i)) / (Ac.GetX(1) - Ac.GetX(0))
                Sreducz = (Ac.GetZ(1, i) - Ac.GetZ(0, i)) / (Ac.GetX(1) - Ac.GetX(0))

                ' Band limits at the start point's x, used to test whether that end lies inside
                ' the band.
                P1 = Y0 + UpperSlope * (Ac.GetX(0) - X0)
                P2 = z0 + LowerSlope * (Ac.GetX(0) - X0)
                If X0 <= Ac.GetX(0) And Ac.GetX(0) <= X1 Then        'is the point of interest inside the area of interest
                    If Ac.GetZ(0, i) <= P1 And Ac.GetZ(0, i) >= P2 Then
                        NoPointPlot += 1
                        BpPoints(NoPointPlot) = Ac.GetX(0)
                        BpLoadLine(NoPointPlot) = Ac.GetZ(0, i)
                        ' Jumps once a second point is recorded; after only one point, the
                        ' remaining candidates are still tried.
                        If NoPointPlot = 1 Then GoTo NewCalcStartPoint
                    End If
                End If
                ' P1 and P2 are recomputed at the end point's x for the same test.
                P1 = Y0 + UpperSlope * (Ac.GetX(1) - X0)
                P2 = z0 + LowerSlope * (Ac.GetX(1) - X0)
                If X0 <= Ac.GetX(1) And Ac.GetX(1) <= X1 Then        'is the point of interest inside the area of interest
                    If Ac.GetZ(1, i) <= P1 And Ac.GetZ(1, i) >= P2 Then
                        NoPointPlot += 1
                        BpPoints(NoPointPlot) = Ac.GetX(1)
                        BpLoadLine(NoPointPlot) = Ac.GetZ(1, i)
                        If NoPointPlot = 1 Then GoTo NewCalcStartPoint
                    End If
                End If

                'test if the load line crosses the edges of the bearing area
                If GeometryHelpers.LineSegmentsIntesect(X0, z0, X0, Y0, Ac.GetX(0), Ac.GetZ(0, i), Ac.GetX(1), Ac.GetZ(1, i), P1, P2) Then
                    ' The intersection helper returns the crossing point through P1 and P2, so
                    ' here they hold x and z rather than band limits; the edges are tried left,
                    ' right, lower, then upper.
                    NoPointPlot += 1
                    BpPoints(NoPointPlot) = P1
                    BpLoadLine(NoPointPlot) = P2
                    If NoPointPlot = 1 Then GoTo NewCalcStartPoint
                End If
                If GeometryHelpers.LineSegmentsIntesect(X1, z1, X1, Y1, Ac.GetX(0), Ac.GetZ(0, i), Ac.GetX(1), Ac.GetZ(1, i), P1, P2) Then
                    NoPointPlot += 1
                    BpPoints(NoPointPlot) = P1
                    BpLoadLine(NoPointPlot) = P2
                    If NoPointPlot = 1 Then GoTo NewCalcStartPoint
                End If
                If GeometryHelpers.LineSegmentsIntesect(X0, z0, X1, z1, Ac.GetX(0), Ac.GetZ(0, i), Ac.GetX(1), Ac.GetZ(1, i), P1, P2) Then
                    NoPointPlot += 1
                    BpPoints(NoPointPlot) = P1
                    BpLoadLine(NoPointPlot) = P2
                    If NoPointPlot = 1 Then GoTo NewCalcStartPoint
                End If
                If GeometryHelpers.LineSegmentsIntesect(X0, Y0, X1, Y1, Ac.GetX(0), Ac.GetZ(0, i), Ac.GetX(1), Ac.GetZ(1, i), P1, P2) Then
                    NoPointPlot += 1
                    BpPoints(NoPointPlot) = P1
                    BpLoadLine(NoPointPlot) = P2
                    If NoPointPlot = 1 Then GoTo NewCalcStartPoint
                End If
                ' Fewer than two points were found, so the line is treated as missing the band.
                Qy_StripLoad = 0.0#
                GoTo NextStep
NewCalcStartPoint:  'Analyzes the bearing pad with the new starting and ending points determined above
                If NoPointPlot = 1 Then
                    ' Intensities at both clip points are interpolated along x from the load
                    ' line's start.
                    PointLine(0) = Ac.GetStageZ(0, i) + Sreduc * (BpPoints(0) - Ac.GetX(0))
                    PointLine(1) = Ac.GetStageZ(0, i) + Sreduc * (BpPoints(1) - Ac.GetX(0))

                    ' P1 is reused as the straight distance between the clip points; for points
                    ' (1, 2) and (4, 6) with intensities 10 and 16 it is 5, giving 5 * 26 / 2 =
                    ' 65.
                    P1 = Math.Sqrt(Math.Pow(BpPoints(1) - BpPoints(0), 2) + Math.Pow(BpLoadLine(1) - BpLoadLine(0), 2))
                    Qy_StripLoad = P1 * (PointLine(0) + PointLine(1)) / 2.0#
                End If
            End If
        End If
NextStep:
        ' The Rem3 factor is applied on every path, zero results included.
        Qy_StripLoad *= Rem3
    End Function


    ''' <summary>
    ''' Determines the Min/Max Y coordinates of the active point loads.  If no point load is active, the wall spacing around the wall's Y is used.
    ''' </summary>
    ''' <param name="i"></param>
    ''' <param name="C0"></param>
    ''' <param name="vs"></param>
    ''' <param name="pointLoads"></param>
    ''' <param name="Ymin"></param>
    ''' <param name="Ymax"></param>
    ''' <param name="Gz"></param>
    ''' <remarks></remarks>
    Sub Find_Ylimits_PointLoads(ByRef i As Integer, ByRef C0 As WallAnalysis.RetainingWall, ByRef vs As List(Of SoilReinforcement.Support), ByRef pointLoads() As LoadCalculator.PointLoad, ByRef Ymin As Double, ByRef Ymax As Double, ByRef Gz As SlopeSearchSettings)
        ' The Y extent is chosen by Gz.L3D_Type: 0 takes the wall spacing about C0.Y, 1 takes the
        ' active point loads, 3 takes the largest active support spacing and 2 takes fixed offsets
        ' from the settings.
        Dim t, j, Yval, Yvalz, maxSpacing As Double
        Dim tval As Boolean = True
        If Gz.L3D_Type = 0 Then
            Yval = C0.Y - C0.WallSpacing() / 2
            Yvalz = C0.Y + C0.WallSpacing() / 2
        ElseIf Gz.L3D_Type = 1 Then
            ' Starting at C0.Y keeps the wall's own Y inside the range; a single active load at 12
            ' with C0.Y = 10 gives 10..12.
            Yval = C0.Y
            Yvalz = C0.Y
            Try
                For t = 0.0 To pointLoads.GetUpperBound(0)
                    j = i
                    ' Clamps the stage index to the last entry of the load's activity array, so
                    ' loads with fewer stage entries use their final state.
                    j = Math.Min(j, pointLoads(t).IsActive.GetUpperBound(0))
                    If pointLoads(t).IsActive(j) Then
                        Yval = Math.Min(Yval, pointLoads(t).YCoord)
                        Yvalz = Math.Max(Yvalz, pointLoads(t).YCoord)
                        tval = False
                    End If
                Next
                ' No active point load found, so the wall-spacing band is used as for type 0.
                If tval Then
                    Yval = C0.Y - C0.WallSpacing() / 2.0#
                    Yvalz = C0.Y + C0.WallSpacing() / 2.0#
                End If
            Catch ex As Exception
                ' Any failure while reading the loads also falls back to the wall-spacing band.
                Yval = C0.Y - C0.WallSpacing() / 2
                Yvalz = C0.Y + C0.WallSpacing() / 2
            End Try
        ElseIf Gz.L3D_Type = 3 Then
            ' Example: wall spacing 2, one active support with spacing 3 and C0.Y = 10 give
            ' 8.5..11.5; the wall spacing is the floor.
            maxSpacing = C0.WallSpacing()
            Yval = C0.Y - C0.WallSpacing() / 2
            Yvalz = C0.Y + C0.WallSpacing() / 2
            Try
                For t = 0 To vs.Count - 1
                    If vs.Item(CInt(t)).IsActive(i) Then
                        maxSpacing = Math.Max(maxSpacing, vs.Item(CInt(t)).Spacing)
                        tval = False
                    End If
                Next
                Yval = C0.Y - maxSpacing / 2
                Yvalz = C0.Y + maxSpacing / 2
            Catch ex As Exception
                Yval = C0.Y - C0.WallSpacing() / 2
                Yvalz = C0.Y + C0.WallSpacing() / 2
            End Try
        ElseIf Gz.L3D_Type = 2 Then
            ' Offsets are sorted with Min and Max, so either setting may hold the lower value;
            ' offsets -1 and 2 with C0.Y = 10 give 9..12.
            Yval = C0.Y + Math.Min(Gz.L3D_Ymin, Gz.L3D_Yplus)
            Yvalz = C0.Y + Math.Max(Gz.L3D_Yplus, Gz.L3D_Ymin)
        End If
        ' The range is only widened, never narrowed, so values the caller set beforehand are kept.
        Ymin = Math.Min(Ymin, Yval)
        Ymax = Math.Max(Ymax, Yvalz)
    End Sub


    ''' <summary>
    ''' Mirrors Find_Ylimits_PointLoads for every L3D_Type except type 1, where the extent comes
    ''' from the Y bounds of each axle of the active vehicles.
    ''' </summary>
    Sub Find_Ylimits_VehicleLoads(ByRef i As Integer, ByRef C0 As WallAnalysis.RetainingWall, ByRef vs As List(Of SoilReinforcement.Support), ByRef vehicleLoads() As LoadCalculator.Vehicle, ByRef Ymin As Double, ByRef Ymax As Double, ByRef Gz As SlopeSearchSettings)
        Dim t, j, k, Yval, Yvalz, maxSpacing As Double
        Dim tval As Boolean = True
        If Gz.L3D_Type = 0 Then
            Yval = C0.Y - C0.WallSpacing() / 2
            Yvalz = C0.Y + C0.WallSpacing() / 2
        ElseIf Gz.L3D_Type = 1 Then
            Yval = C0.Y
            Yvalz = C0.Y
            Try
                For t = 0.0 To vehicleLoads.GetUpperBound(0)
                    If vehicleLoads(t).IsActive(i) Then
                        j = i
                        ' The axle bounds are read at the stage index clamped to the vehicle's
                        ' last activity entry.
                        j = Math.Min(j, vehicleLoads(t).IsActive.GetUpperBound(0))
                        ' Both stored Y bounds of every axle are folded into the range, so a
                        ' vehicle's full width is covered whichever bound is larger.
                        For k = 0.0 To vehicleLoads(t).AxleOffset.GetUpperBound(0)
                            Yval = Math.Min(Yval, vehicleLoads(t).AxleYBounds(k, 0, j))
                            Yvalz = Math.Max(Yvalz, vehicleLoads(t).AxleYBounds(k, 0, j))
                            Yval = Math.Min(Yval, vehicleLoads(t).AxleYBounds(k, 1, j))
                            Yvalz = Math.Max(Yvalz, vehicleLoads(t).AxleYBounds(k, 1, j))
                            tval = False
                        Next
                    End If
                Next
                ' No active vehicle found, so the wall-spacing band about C0.Y is used.
                If tval Then
                    Yval = C0.Y - C0.WallSpacing() / 2.0#
                    Yvalz = C0.Y + C0.WallSpacing() / 2.0#
                End If
            Catch ex As Exception
                ' Any failure in the vehicle loop falls back to the same wall-spacing band.
                Yval = C0.Y - C0.WallSpacing() / 2
                Yvalz = C0.Y + C0.WallSpacing() / 2
            End Try
        ElseIf Gz.L3D_Type = 3 Then
            maxSpacing = C0.WallSpacing()
            Yval = C0.Y - C0.WallSpacing() / 2
            Yvalz = C0.Y + C0.WallSpacing() / 2
            Try
                For t = 0 To vs.Count - 1
                    If vs.Item(CInt(t)).IsActive(i) Then
                        maxSpacing = Math.Max(maxSpacing, vs.Item(CInt(t)).Spacing)
                        tval = False
                    End If
                Next
                Yval = C0.Y - maxSpacing / 2
                Yvalz = C0.Y + maxSpacing / 2
            Catch ex As Exception
                Yval = C0.Y - C0.WallSpacing() / 2
                Yvalz = C0.Y + C0.WallSpacing() / 2
            End Try
        ElseIf Gz.L3D_Type = 2 Then
            Yval = C0.Y + Math.Min(Gz.L3D_Ymin, Gz.L3D_Yplus)
            Yvalz = C0.Y + Math.Max(Gz.L3D_Yplus, Gz.L3D_Ymin)
        End If
        ' As with point loads, the caller's Ymin and Ymax can only grow.
        Ymin = Math.Min(Ymin, Yval)
        Ymax = Math.Max(Ymax, Yvalz)
    End Sub


#End Region

End Module
