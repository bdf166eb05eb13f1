' Reshapes trial slip surfaces, sizes the nail result arrays, works out wave pore-pressure loads
' on slices and draws them, and defines the Slice record these steps use. Trial surfaces arrive as
' parallel X/Y arrays indexed 0 to N and are edited in place. AdjustSurfaceForBelowWalls uses
' DoesSegmentCrossWall to push points down under active walls, and ApplySurfaceConstraints pushes
' interior points below the ground surface and lowers points on segments that cross a given path.
' ApplyWavePressuresOnSliceSurface resets and then refills the wave fields of every slice in
' Slices through FindWaveGWTpressureDiffAtLocation. Draw_WavePressuresTop reads those same fields,
' so it shows current loads only after that pass has run.
Imports System.Math

Partial Module SlopeStability2
#Region "New Slope Stability Code 2016"

    Partial Public Class SlopeAnalysis

#Region "Slope Surface Items"
        ''' <summary>
        ''' Edits X_Points/Y_Points (indices 0 to N) in place for each wall whose stage at SideIndex
        ''' has fb set. The wall's horizontal band runs from the wall X to the X of the first
        ''' RightSurface point of that stage, taken in either order. Any node inside the band that
        ''' sits above the active wall bottom is dropped 2 units below it. For example, with the
        ''' wall at X = 10, RightSurface(0).X = 14 and a bottom at 20, a node at (12, 25) moves to
        ''' (12, 18).
        ''' </summary>
        Private Sub AdjustSurfaceForBelowWalls(ByRef X_Points() As Double, ByRef Y_Points() As Double, ByVal N As Integer, ByVal SideIndex As Integer, ByRef d_str As SummaryTableBuilder.DesignSection)
            'Purpose: Function to drop any surface below the wall bottom to help the bearing analysis work become properly situated

            Dim vcutoff As Double
            ' Fixed drop below the wall bottom, in the same length units as the coordinates.
            vcutoff = 2
            Dim i As Integer

            'Lower points and segments that overlap the wall
            For i = 0 To d_str.GetNumberOfWalls Step 1
                ' Only walls flagged fb for this side's stage affect the surface; the others leave
                ' the points untouched.
                If d_str.Walls(i).Stages(SideIndex).fb = True Then
                    Dim WallX As Double, WallBottomX As Double, WallBottomElevation As Double
                    WallX = d_str.Walls(i).MyWall.X
                    WallBottomX = d_str.Walls(i).Stages(SideIndex).RightSurface(0).X
                    WallBottomElevation = d_str.Walls(i).Stages(SideIndex).WallBottomActive
                    Dim Wallxmin As Double, wallxmax As Double
                    ' Min/Max allow the wall's right surface to start on either side of the wall
                    ' line.
                    Wallxmin = Min(WallX, WallBottomX)
                    wallxmax = Max(WallX, WallBottomX)

                    'Adjust the relevant nodes
                    Dim p As Integer
                    For p = 0 To N Step 1
                        If (X_Points(p) >= Wallxmin) = True And (X_Points(p) <= wallxmax) = True Then
                            If Y_Points(p) > WallBottomElevation Then
                                Y_Points(p) = WallBottomElevation - vcutoff
                                ' When ProjectInfo.Bottom differs from
                                ' BinaryResources.GetDouble(8), the lowered node is raised back to
                                ' at least Bottom plus BinaryResources.GetDouble(9), so it cannot
                                ' fall below the model base.
                                If d_str.ProjectInfo.Bottom <> BinaryResources.GetDouble(8) Then Y_Points(p) = Max(Y_Points(p), d_str.ProjectInfo.Bottom + BinaryResources.GetDouble(9))
                            End If
                        End If
                    Next p

                    'Adjust any segments that obviously pass through the wall structure
                    For p = 1 To N Step 1
                        ' A segment is flagged when it overlaps the band horizontally and its
                        ' higher end is above the wall bottom. Only the endpoints that lie inside
                        ' the band are lowered; an endpoint outside the band keeps its height even
                        ' when the segment is flagged.
                        If DoesSegmentCrossWall(X_Points(p - 1), Y_Points(p - 1), X_Points(p), Y_Points(p), Wallxmin, wallxmax, WallBottomElevation) = True Then
                            If (X_Points(p - 1) >= Wallxmin) = True And (X_Points(p - 1) <= wallxmax) = True And (Y_Points(p - 1) > WallBottomElevation) Then
                                Y_Points(p - 1) = WallBottomElevation - vcutoff
                                If d_str.ProjectInfo.Bottom <> BinaryResources.GetDouble(8) Then Y_Points(p - 1) = Max(Y_Points(p - 1), d_str.ProjectInfo.Bottom + BinaryResources.GetDouble(9))
                            End If
                            If (X_Points(p) >= Wallxmin) = True And (X_Points(p) <= wallxmax) = True And (Y_Points(p) > WallBottomElevation) Then
                                Y_Points(p) = WallBottomElevation - vcutoff
                                If d_str.ProjectInfo.Bottom <> BinaryResources.GetDouble(8) Then Y_Points(p) = Max(Y_Points(p), d_str.ProjectInfo.Bottom + BinaryResources.GetDouble(9))
                            End If
                        End If
                    Next p
                End If
            Next i
        End Sub

        ''' <summary>
        ''' Returns True when the X ranges of the segment and of the wall band overlap, including
        ''' touching ends, and the higher of the two endpoint Y values is above vtop. The caller
        ''' passes the wall bottom elevation as vtop. For example, a segment from (8, 18) to (11,
        ''' 22) against a band of 10–14 with vtop = 20 overlaps and has 22 &gt; 20, so the result is
        ''' True.
        ''' </summary>
        Private Function DoesSegmentCrossWall(ByVal RightNodeX As Double, ByVal RightNodeY As Double, ByVal LeftNodeX As Double, ByVal LeftNodeY As Double, _
                            ByVal Wall_xmin As Double, ByVal Wall_xmax As Double, vtop As Double) As Boolean
            'Simple check to see if the segment crosses through the wall structure

            Dim segment_xmin As Double, segment_xmax As Double, min_y As Double, max_y As Double
            segment_xmin = Min(RightNodeX, LeftNodeX)
            segment_xmax = Max(RightNodeX, LeftNodeX)
            min_y = Min(RightNodeY, LeftNodeY)
            max_y = Max(RightNodeY, LeftNodeY)

            ' A segment entirely to the left or right of the band can never cross it, whatever its
            ' heights.
            If segment_xmax < Wall_xmin Or segment_xmin > Wall_xmax Then
                'Segment outside the "wall_xmin" and "wall_xmax"
                Return False
            Else
                'Something below the wall top
                If max_y > vtop And (segment_xmax >= Wall_xmin) = True And (segment_xmin <= Wall_xmax) = True Then
                    Return True
                Else
                    Return False
                End If
            End If

        End Function

#End Region

#Region "Slope Stability Items"
        ''' <summary>
        ''' Puts the centre on or above the higher point and makes it equidistant from both points;
        ''' note the ByRef outputs come y_center first, then x_center. The centre height is the
        ''' higher Y plus BinaryResources.GetDouble(1) times the vertical spread. In the general
        ''' case the centre X is then solved from (xa−xc)²+(ya−yc)² = (xb−xc)²+(yb−yc)². For
        ''' example, (0,0) and (4,0) give y_center = 0 and x_center = 16/8 = 2, so radius = 2.
        ''' </summary>
        Private Sub GenerateCircularArcParameters(ByVal xa As Double, ByVal ya As Double, ByVal xb As Double, ByVal yb As Double, ByRef y_center As Double, ByRef x_center As Double, ByRef radius As Double)
            'Purpose: To generate the x and y center of the circle and the radius through the two given points

            Dim dx = xb - xa, dy = yb - ya
            ' When the points are almost vertically aligned (|dx| below
            ' BinaryResources.GetDouble(240)), the centre X is taken as their midpoint instead of
            ' dividing by 2*dx.
            If Abs(dx) < BinaryResources.GetDouble(240) Then
                'Vertical line
                x_center = (xa + xb) / 2
                y_center = Max(ya, yb) + Abs(dy) * BinaryResources.GetDouble(1)
                radius = Sqrt((x_center - xa) ^ 2 + (y_center - ya) ^ 2)
            Else
                y_center = Max(ya, yb) + BinaryResources.GetDouble(1) * Abs(dy)

                ' The equal-distance equation above, rearranged for xc; it is linear because the
                ' xc² and yc² terms cancel.
                x_center = (xb ^ 2 - 2 * y_center * yb + yb ^ 2 - xa ^ 2 + 2 * y_center * ya - ya ^ 2) / (2 * dx)

                'Find the radius
                radius = Sqrt((x_center - xa) ^ 2 + (y_center - ya) ^ 2)
            End If
        End Sub

        ''' <summary>
        ''' Adjusts the interior points 1 to N−1 in place; points 0 and N are never moved by the
        ''' first loop. The step used is lowering / N, where lowering is the larger of
        ''' BinaryResources.GetDouble(60) and the height difference between the end points. For
        ''' example, with N = 10, Y(0) = 50 and Y(N) = 30, a difference of 20 that exceeds
        ''' GetDouble(60) gives a step of 2.
        ''' </summary>
        Private Sub ApplySurfaceConstraints(ByRef X_Points() As Double, ByRef Y_Points() As Double, ByVal N As Integer, ByRef d_str As SummaryTableBuilder.DesignSection, ByRef PathX() As Double, ByRef PathY() As Double, ByRef d_prj As CountryLookup.ProjectModel, ByVal StageIndex As Integer)
            'Purpose: Lower the points of a trial surface that lie above the ground surface and the segments that cross the given path

            Dim intersect_x As Double, intersect_y As Double
            Dim lowering As Double
            lowering = Max(BinaryResources.GetDouble(60), Abs(Y_Points(N) - Y_Points(0)))

            Dim p As Integer
            For p = 1 To N - 1 Step 1
                Do
                    ' The ground elevation for this stage at the point's X. A point on or above it
                    ' is moved to one step below the ground.
                    Dim y_surface As Double = SurfaceCalculations.Y_SurfaceGeneral(StageIndex, X_Points(p), d_str, d_prj)
                    If Y_Points(p) >= y_surface Then
                        Y_Points(p) = y_surface - lowering / N
                        ' Exit For leaves the outer For p loop, so once a point ends up under
                        ' ProjectInfo.Bottom, the points after it are not checked against the
                        ' ground.
                        If Y_Points(p) < d_str.ProjectInfo.Bottom Then Exit For
                    Else
                        Exit Do
                    End If
                Loop
            Next p

            ' For each segment from p−1 to p, starting at the index from
            ' BinaryResources.GetInt(3), the left endpoint is lowered one step at a time until the
            ' segment no longer intersects the path PathX/PathY.
            For p = BinaryResources.GetInt(3) To N - 1 Step 1
                Do While GeometryHelpers.Path_Segment_Intersect_Array(PathX, PathY, X_Points(p - 1), Y_Points(p - 1), X_Points(p), Y_Points(p), intersect_x, intersect_y)
                    Y_Points(p - 1) = Y_Points(p - 1) - lowering / N
                    ' Going below ProjectInfo.Bottom ends the whole routine, so no later segment
                    ' is tested against the path.
                    If Y_Points(p - 1) < d_str.ProjectInfo.Bottom Then Exit Sub
                Loop
            Next p
        End Sub

#End Region

        ''' <summary>
        ''' For N &gt;= 0, sizes the seven nail result arrays to indices 0 to N. With preserve =
        ''' False they are created fresh; with preserve = True their existing contents are kept up
        ''' to the new length. A negative N releases all seven arrays to Nothing. N and preserve are
        ''' ByRef but are not changed here.
        ''' </summary>
        Public Sub ResizeNailResults(ByRef N As Integer, ByRef [preserve] As Boolean)

            If N >= 0 Then
                If [preserve] = False Then
                    ReDim NailResults(0 To N)
                    ReDim NailAxialForces(0 To N)
                    ReDim BaseLength2(0 To N)
                    ReDim BaseWidths(0 To N)
                    ReDim ActiveForce(0 To N)
                    ReDim AccumulatedLoad(0 To N)
                    ReDim NailMatrix(0 To BinaryResources.GetInt(16) - 1, 0 To N)
                Else
                    ReDim Preserve NailResults(0 To N)
                    ReDim Preserve NailAxialForces(0 To N)
                    ReDim Preserve BaseLength2(0 To N)
                    ReDim Preserve BaseWidths(0 To N)
                    ReDim Preserve ActiveForce(0 To N)
                    ReDim Preserve AccumulatedLoad(0 To N)
                    ' ReDim Preserve may only change the last dimension, so the first bound of
                    ' NailMatrix must stay at BinaryResources.GetInt(16) − 1 as it is in the
                    ' non-preserve branch.
                    ReDim Preserve NailMatrix(0 To BinaryResources.GetInt(16) - 1, 0 To N)
                End If
            Else
                NailResults = Nothing
                NailAxialForces = Nothing
                BaseLength2 = Nothing
                BaseWidths = Nothing
                ActiveForce = Nothing
                AccumulatedLoad = Nothing
                NailMatrix = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Works only when wall 0's stage selected by SliceIndex uses the distributed-pressure wave
        ''' method; with any other method, the slices' wave fields are left as they are. SliceIndex
        ''' is used as that stage index and is passed on for the profile and water-elevation
        ''' lookups.
        ''' </summary>
        Public Sub ApplyWavePressuresOnSliceSurface(ByRef d_str As SummaryTableBuilder.DesignSection, ByRef SliceIndex As Integer, ByRef DesignMethod As SlopeSearchSettings)
            'Purpose: To apply the Wave Pressures on the surface of the slices
            If d_str.Walls(0).Stages(SliceIndex).WaveSettings.DesignMethod = SheetPileDesign.GeneralAppliedPressureType.DistributedPressure Then
                'Pressure is going to be applied as a horizontal line force distributed over the slice surface

                Dim d_FR As Slice, WaterUnitWeight As Double
                ' This product is what FindWaveGWTpressureDiffAtLocation receives as its
                ' per-unit-height weight (y_perFT), which scales every head difference.
                WaterUnitWeight = d_str.Water(0).Height * d_str.ProjectInfo.v

                'Reset all the wave pressures before attempting to recalculate them
                For Each d_FR In Slices
                    ' Every slice is reset first, so slices that are skipped or lie outside the
                    ' profile in the second loop cannot keep loads from an earlier run.
                    d_FR.PressureUp = BinaryResources.GetDouble(8)
                    d_FR.PressureDown = BinaryResources.GetDouble(8)
                    d_FR.AuxiliaryLoad = BinaryResources.GetDouble(8)
                Next d_FR


                For Each d_FR In Slices
                    ' Slices below a wall or tied to a wall (WallIndex >= 0) get no surface wave
                    ' pressure. The Slice constructors set WallIndex to −1, so a slice is eligible
                    ' unless something else assigns it.
                    If d_FR.IsBelowWall = False And d_FR.WallIndex < 0 Then
                        'Skip the face of the wall since it's handled independently in most cases

                        'Find the Wave Profile
                        Dim WaveProf As SurfaceLineModule.SurfaceLine = d_str.ReturnApplicableWaveProfileResult(SliceIndex, d_FR.RightX)

                        ' The profile must exist and its upper bound must be at least
                        ' BinaryResources.GetInt(3); its first and last points give the X range it
                        ' covers.
                        If WaveProf Is Nothing = False AndAlso WaveProf.Points Is Nothing = False AndAlso WaveProf.Points.GetUpperBound(0) >= BinaryResources.GetInt(3) Then
                            'A wave profile exists and has points

                            Dim WaveProf_xmin As Double, WaveProf_xmax As Double, FR_Pressure As Double
                            WaveProf_xmin = WaveProf.Points(0).X
                            WaveProf_xmax = WaveProf.Points(WaveProf.Points.GetUpperBound(0)).X

                            'Check the left side and apply the wave profile pressure
                            FR_Pressure = BinaryResources.GetDouble(8)
                            If (d_FR.LeftX >= WaveProf_xmin) = True And (d_FR.LeftX <= WaveProf_xmax) = True Then
                                ' The left edge's pressure, at LeftX and with LeftHead as the node
                                ' height, goes into PressureUp. The right edge's pressure, at
                                ' RightX and with RightHead, goes into PressureDown. Each is
                                ' scaled by WaveSurfaceAdjustmentFactor and is written only when
                                ' the edge lies within the profile's X range.
                                FR_Pressure = FindWaveGWTpressureDiffAtLocation(d_FR.LeftX, d_str, SliceIndex, WaveProf, d_FR.LeftHead, WaterUnitWeight) * DesignMethod.WaveSurfaceAdjustmentFactor
                            End If
                            If FR_Pressure <> BinaryResources.GetDouble(8) Then d_FR.PressureUp = FR_Pressure

                            'Check the right side and apply the wave profile pressure
                            FR_Pressure = BinaryResources.GetDouble(8)
                            If (d_FR.RightX >= WaveProf_xmin) = True And (d_FR.RightX <= WaveProf_xmax) = True Then
                                FR_Pressure = FindWaveGWTpressureDiffAtLocation(d_FR.RightX, d_str, SliceIndex, WaveProf, d_FR.RightHead, WaterUnitWeight) * DesignMethod.WaveSurfaceAdjustmentFactor
                            End If
                            If FR_Pressure <> BinaryResources.GetDouble(8) Then d_FR.PressureDown = FR_Pressure

                            ' The resultant is BinaryResources.GetDouble(17) times the sum of the
                            ' two edge pressures times Depth3. It is computed only when at least
                            ' one edge pressure differs from GetDouble(8).
                            If d_FR.PressureUp <> BinaryResources.GetDouble(8) Or d_FR.PressureDown <> BinaryResources.GetDouble(8) Then d_FR.AuxiliaryLoad = BinaryResources.GetDouble(17) * (d_FR.PressureUp + d_FR.PressureDown) * d_FR.Depth3

                        End If
                    End If
                Next d_FR
            End If


        End Sub

        ''' <summary>
        ''' Compares the wave elevation with the groundwater elevation at NodeX and turns the
        ''' difference into a pressure using y_perFT. Suppose the wave is at 10 and the groundwater
        ''' at 6. A node at 4 then gets y·(10−6), and a node at 8 gets y·(10−8), because the head is
        ''' measured from the higher of the node and the groundwater. When the groundwater is above
        ''' the wave, a node below the groundwater gets the negative value y·(wave−GWT).
        ''' </summary>
        Public Function FindWaveGWTpressureDiffAtLocation(ByRef NodeX As Double, ByRef d_str As SummaryTableBuilder.DesignSection, ByRef SliceIndex As Integer, ByRef WaveSurface As SurfaceLineModule.SurfaceLine, ByRef NodeY As Double, ByRef y_perFT As Double) As Double
            'Purpose: Given an X point, the Wave Profile Line, the GWT location and unit weight of water, find the maximum pressure difference between the wave profile and the GWT
            Dim ypor_wave As Double, GWT_stage As StageListHelpers.StageSettings = Nothing, ypor_GWT As Double

            'First, find the GWT elevation
            ypor_GWT = FlowBoundaryHelpers.Water_EL(SliceIndex, NodeX, d_str, 0, GWT_stage)
            ' The default result when no wave elevation is found at NodeX.
            ypor_wave = BinaryResources.GetDouble(8)


            'Now, find the wave profile elevation at the same point
            If GeometryHelpers.Find_VALatX(WaveSurface.Points, NodeX, ypor_wave, 0) = True Then
                'We have both elevations, now find the differential
                If ypor_wave > ypor_GWT = True Then
                    'The wave profile is above the GWT and produces additional pore pressure
                    If NodeY < ypor_wave = True Then
                        ' A node at or above the wave level takes the else branch and gets no wave
                        ' pressure.
                        FindWaveGWTpressureDiffAtLocation = y_perFT * (ypor_wave - Max(NodeY, ypor_GWT))
                    Else
                        FindWaveGWTpressureDiffAtLocation = BinaryResources.GetDouble(8)
                    End If
                ElseIf ypor_wave < ypor_GWT = True Then
                    'The GWT is above the wave profile
                    If NodeY < ypor_GWT = True Then
                        FindWaveGWTpressureDiffAtLocation = y_perFT * (ypor_wave - ypor_GWT)
                    Else
                        FindWaveGWTpressureDiffAtLocation = BinaryResources.GetDouble(8)
                    End If
                Else
                    FindWaveGWTpressureDiffAtLocation = BinaryResources.GetDouble(8) 'The water elevations are the same and no head difference exists
                End If
            Else
                FindWaveGWTpressureDiffAtLocation = BinaryResources.GetDouble(8) 'No wave profile found at the point
            End If

        End Function


        Public Sub Draw_WavePressuresTop(ByRef g As System.Drawing.Graphics, ByRef form_width As Integer, ByRef form_height As Integer, ByRef d_mms As GraphDrawing2.GraphSettings, ByRef AdjustmentFactor As Double, ByRef ShowToolTip As Boolean, ByRef fontfam As System.Drawing.Font, ByRef mybrush As Brush)
            'Function to draw wave loads on TOP of the surface

            For Each d_FR As Slice In Me.Slices
                ' Pressures are rounded to BinaryResources.GetInt(15) decimals before the check,
                ' so very small residual values do not draw a wave arrow. The drawing itself is
                ' left to each slice's Draw_WavePressuresOnTop.
                If Math.Round(d_FR.PressureUp, BinaryResources.GetInt(15)) <> BinaryResources.GetDouble(8) Or Math.Round(d_FR.PressureDown, BinaryResources.GetInt(15)) <> BinaryResources.GetDouble(8) Then d_FR.Draw_WavePressuresOnTop(g, form_width, form_height, d_mms, AdjustmentFactor, ShowToolTip, UnitConversions.ValueFont, mybrush)
            Next d_FR
        End Sub

        ''' <summary>
        ''' A Structure, so assigning a Particle or reading it from an array gives a copy of its
        ''' fields; changes made to that copy do not reach the stored element.
        ''' </summary>
        Public Structure Particle
            Public Surface As SurfaceLineModule.SurfaceLine
            Public Velocity As SurfaceLineModule.SurfaceLine
            Public BestSurface As SurfaceLineModule.SurfaceLine
            Public BestFactorOfSafety As Double
            Public FactorOfSafety As Double
            Public IsValid As Boolean
            Public Profile As NailAnalysisContext
            Public StartIndex As Integer
            Public StagnationCount As Integer
            Public OwnerSolver As SlopeAnalysis
            Public BestSolver As SlopeAnalysis
            Public IsClosed As Boolean
            Public ScaleFactor As Double
            Public ScaleVelocity As Double
            Public Reference As SurfaceLineModule.SurfaceLine
        End Structure

        ''' <summary>
        ''' A Structure like Particle, copied on assignment; its fields keep their language defaults
        ''' until they are set.
        ''' </summary>
        Public Structure SearchBounds
            Public Index2 As Integer
            Public Offset As Integer
            Public Start As Double
            Public [End] As Double
            Public Lower As Double
            Public Upper As Double
            Public Value As Double
            Public IsSet As Boolean
            Public Count As Integer
        End Structure

        ''' <summary>
        ''' A Structure copied on assignment; Duration holds a TimeSpan, while Elapsed is a separate
        ''' Double.
        ''' </summary>
        Public Structure SwarmStatistics
            Public Sequence As Integer
            Public Elapsed As Double
            Public Average As Double
            Public Minimum As Double
            Public Hits As Integer
            Public Misses As Integer
            Public Duration As System.TimeSpan
        End Structure

    End Class

    Public Class InterslicePoint
        Public Xs() As Double
        Public Nodes() As MOD_HelicalPileResults.LateralPileStagePYresults
        Public Fx() As Double
    End Class

    Partial Public Class Slice
        Public Index As Integer
        Public Material As PathDetection.PathShape
        Public LeftX As Double
        Public RightX As Double
        Public BottomLeftY As Double
        Public BottomLevel As Double
        Public BaseAngle As Double
        Public Head As Double
        Public CosBaseAngle As Double
        Public ArrowLength As Double
        Public Load As Double
        Public Radius As Double
        Public Depth2 As Double
        Public DeltaX As Double
        Public Length As Double
        Public Depth3 As Double
        Public LeftHead As Double
        Public RightHead As Double
        Public ForceInclination As Double
        Public LoadFactor As Double
        Public Moment As Double
        Public Area As Double
        Public BaseShearForce As Double
        Public ExternalLoad As Double
        Public EffectiveForce As Double
        Public UpliftForce As Double
        Public Drag As Double
        Public Cohesion3 As Double
        Public AdditionalCohesion As Double
        Public IsActive3 As Boolean
        Public FrictionAngle As Double
        Public Cohesion2 As Double
        Public Slope As Double
        Public m_hb As Double
        Public s_hb As Double
        Public Depth As Double
        Public LeftC As Double
        Public FirstMode As Integer
        Public EndNode As Integer
        Public LeftRockQu As Double
        Public Friction As Double
        Public Cohesion As Double
        Public Density As Double
        Public LeftGsi As Double
        Public LeftMi As Double
        Public LeftDhb As Double
        Public RightBaseAngle As Double
        Public Acceleration As Double
        Public Iteration As Integer
        Public Phase As Integer
        Public Energy As Double
        Public Ratio As Double
        Public Alpha As Double
        Public Beta As Double
        Public Gamma3 As Double
        Public Delta As Double
        Public Epsilon As Double
        Public ForwardIncrement As Double
        Public Eta As Double
        Public RightSurfaceY As Double
        Public CentroidLeftX As Double
        Public Kappa As Double
        Public CentroidRightX As Double
        Public BottomWaterForce As Double
        Public Nu As Double
        Public ExternalForceB As Double
        Public HorizontalDelta As Double
        Public ExtraLoadX As Double
        Public BottomShift As Double
        Public BoundaryPressure As Double
        Public Chi As Double
        Public Psi As Double
        Public InterSliceForceLeft As Double
        Public LeftLoad As Double
        Public BaseLoad As Double
        Public Offset As Double
        Public Gradient As Double
        Public Curvature As Double
        Public Anchor As Double
        Public Bearing As Double
        Public ExtraLoadY3 As Double
        Public Capacity As Double
        Public Demand As Double
        Public Factor As Double
        Public Margin As Double
        Public Surcharge As Double
        Public Elevation As Double
        Public MomentCoefficientLeft As Double
        Public Abscissa As Double
        ''' <summary>
        ''' PressureUp and PressureDown are filled by ApplyWavePressuresOnSliceSurface from the
        ''' left-edge and right-edge wave pressures respectively. Draw_WavePressuresTop draws a
        ''' slice only when one of them is nonzero after rounding.
        ''' </summary>
        Public PressureUp As Double
        Public PressureDown As Double
        ''' <summary>
        ''' The resultant wave load on the slice surface, built from PressureUp, PressureDown and
        ''' Depth3.
        ''' </summary>
        Public AuxiliaryLoad As Double
        Public LeftAnchorForce As Double
        Public [Exit] As Double
        Public Entry As Double
        Public Reaction As Double
        Public LeftLateralStress As Double
        Public RightLateralStress As Double
        Public LeftCurvature As Double
        Public RightCurvature As Double
        ''' <summary>
        ''' A value of −1, set by both constructors, means the slice is not tied to a wall, so the
        ''' wave-pressure pass may load it.
        ''' </summary>
        Public WallIndex As Integer
        Public IsBelowWall As Boolean
        Public CoefficientLeft As Double
        Public Bulge As Double
        Public RestoringForce As Double
        Public Heave As Double
        Public DR_Side As Integer
        Public Base As Double
        Public Crest As Double
        Public PhiTerm As Double
        Public Heel As Double
        Public Rise As Double
        Public LeftSliceX() As Double
        Public LeftFriction() As Double
        Public LeftCohesionArray() As Double
        Public CohesionValues() As Double
        Public Forces() As Double
        Public LeftTribDX() As Double
        Public RightSliceX() As Double
        Public RightFriction() As Double
        Public Pressures() As Double
        Public CohesionValuesRight() As Double
        Public RightSoilCohesion() As Double
        Public RightTribDX() As Double
        Public ConfinementDepth As Double
        Public Deviation As Double
        Public Dn As Double
        Public Dp As Double

        ''' <summary>
        ''' Sets the listed fields to BinaryResources.GetDouble(8). Fields not listed, such as
        ''' Moment, Head or the arrays, keep the language defaults (zero or Nothing).
        ''' </summary>
        Public Sub New(ByVal sliceIndex As Integer)
            Index = sliceIndex
            Me.LeftX = BinaryResources.GetDouble(8)
            Me.RightX = BinaryResources.GetDouble(8)
            Me.BottomLeftY = BinaryResources.GetDouble(8)
            BottomLevel = BinaryResources.GetDouble(8)
            Me.BaseAngle = BinaryResources.GetDouble(8)
            DeltaX = BinaryResources.GetDouble(8)
            Length = BinaryResources.GetDouble(8)
            Me.LeftHead = BinaryResources.GetDouble(8)
            Me.RightHead = BinaryResources.GetDouble(8)
            Me.ForceInclination = BinaryResources.GetDouble(8)
            Me.LoadFactor = BinaryResources.GetDouble(8)
            Area = BinaryResources.GetDouble(8)
            Me.BaseShearForce = BinaryResources.GetDouble(8)
            Me.EffectiveForce = BinaryResources.GetDouble(8)
            FrictionAngle = BinaryResources.GetDouble(8)
            Me.Cohesion2 = BinaryResources.GetDouble(8)
            Me.ForwardIncrement = BinaryResources.GetDouble(8)
            Me.Eta = BinaryResources.GetDouble(8)
            Me.RightSurfaceY = BinaryResources.GetDouble(8)
            Me.CentroidLeftX = BinaryResources.GetDouble(8)
            Me.Kappa = BinaryResources.GetDouble(8)
            Me.CentroidRightX = BinaryResources.GetDouble(8)
            Me.BottomWaterForce = BinaryResources.GetDouble(8)
            Me.Nu = BinaryResources.GetDouble(8)
            Me.ExternalForceB = BinaryResources.GetDouble(8)
            Me.HorizontalDelta = BinaryResources.GetDouble(8)
            Me.ExtraLoadX = BinaryResources.GetDouble(8)
            Me.BottomShift = BinaryResources.GetDouble(8)
            Me.Chi = BinaryResources.GetDouble(8)
            Me.Psi = BinaryResources.GetDouble(8)
            Me.InterSliceForceLeft = BinaryResources.GetDouble(8)
            Me.LeftLoad = BinaryResources.GetDouble(8)
            Me.BaseLoad = BinaryResources.GetDouble(8)
            Me.Offset = BinaryResources.GetDouble(8)
            Me.Gradient = BinaryResources.GetDouble(8)
            Me.Curvature = BinaryResources.GetDouble(8)
            Me.Anchor = BinaryResources.GetDouble(8)
            Me.Cohesion3 = BinaryResources.GetDouble(8)
            Me.UpliftForce = BinaryResources.GetDouble(8)
            Me.Drag = BinaryResources.GetDouble(8)
            WallIndex = -1
        End Sub

        ''' <summary>
        ''' Builds a slice whose base runs from (xLeft, yLeft) to (xRight, yRight). LeftHead and
        ''' RightHead are set to the ground elevations that SurfaceCalculations.Y_SurfaceGeneral
        ''' returns for this stage at the two edges.
        ''' </summary>
        Public Sub New(ByVal sliceIndex As Integer, ByVal xLeft As Double, ByVal xRight As Double, ByVal yLeft As Double, ByVal yRight As Double, ByRef section As SummaryTableBuilder.DesignSection, ByVal stageIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            Index = sliceIndex
            Me.LeftX = xLeft
            Me.RightX = xRight
            Me.BottomLeftY = yLeft
            BottomLevel = yRight
            Me.LeftHead = SurfaceCalculations.Y_SurfaceGeneral(stageIndex, Me.LeftX, section, project)
            Me.RightHead = SurfaceCalculations.Y_SurfaceGeneral(stageIndex, Me.RightX, section, project)
            ' The base terms cancel, so Moment is the mean ground elevation of the two edges. For
            ' example, LeftHead 10 and RightHead 8 give 9, whatever the base heights are.
            Me.Moment = (Me.LeftHead + Me.RightHead - Me.BottomLeftY - BottomLevel) / 2 + (Me.BottomLeftY + BottomLevel) / 2
            DeltaX = xRight - xLeft
            ' The angle is positive when the base drops from left to right. For example, with
            ' yLeft 5, yRight 3 and DeltaX 2, the result is Atan(1) = π/4. When xRight equals
            ' xLeft, the division gives an infinity and Atan returns ±π/2, or NaN if the two
            ' heights are also equal.
            Me.BaseAngle = Atan((Me.BottomLeftY - BottomLevel) / DeltaX)
            ' The same slope rule applied to the ground surface between LeftHead and RightHead
            ' instead of the base.
            Me.ForceInclination = Atan((Me.LeftHead - Me.RightHead) / DeltaX)
            Length = BinaryResources.GetDouble(8)
            Me.LoadFactor = BinaryResources.GetDouble(8)
            Area = BinaryResources.GetDouble(8)
            Me.BaseShearForce = BinaryResources.GetDouble(8)
            Me.EffectiveForce = BinaryResources.GetDouble(8)
            FrictionAngle = BinaryResources.GetDouble(8)
            Me.Cohesion2 = BinaryResources.GetDouble(8)
            Me.ForwardIncrement = BinaryResources.GetDouble(8)
            Me.Eta = BinaryResources.GetDouble(8)
            Me.RightSurfaceY = BinaryResources.GetDouble(8)
            Me.CentroidLeftX = BinaryResources.GetDouble(8)
            Me.Kappa = BinaryResources.GetDouble(8)
            Me.CentroidRightX = BinaryResources.GetDouble(8)
            Me.BottomWaterForce = BinaryResources.GetDouble(8)
            Me.Nu = BinaryResources.GetDouble(8)
            Me.ExternalForceB = BinaryResources.GetDouble(8)
            Me.HorizontalDelta = BinaryResources.GetDouble(8)
            Me.ExtraLoadX = BinaryResources.GetDouble(8)
            Me.BottomShift = BinaryResources.GetDouble(8)
            Me.Chi = BinaryResources.GetDouble(8)
            Me.Psi = BinaryResources.GetDouble(8)
            Me.InterSliceForceLeft = BinaryResources.GetDouble(8)
            Me.LeftLoad = BinaryResources.GetDouble(8)
            Me.BaseLoad = BinaryResources.GetDouble(8)
            Me.Offset = BinaryResources.GetDouble(8)
            Me.Gradient = BinaryResources.GetDouble(8)
            Me.Curvature = BinaryResources.GetDouble(8)
            Me.Anchor = BinaryResources.GetDouble(8)
            Me.Cohesion3 = BinaryResources.GetDouble(8)
            Me.UpliftForce = BinaryResources.GetDouble(8)
            Me.Drag = BinaryResources.GetDouble(8)
            WallIndex = -1
        End Sub
    End Class
#End Region

End Module
