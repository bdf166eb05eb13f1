' Integrates stress profiles along an RtLine into a resultant force and a moment, places
' surcharge, footing, building and train loads onto a line, and sums horizontal footing shear and
' base resistance along MSE wall lines. The integration functions read stresses from
' two-dimensional arrays indexed by (line point, zone). Where a depth cuts between two points,
' they write an interpolated stress into the array and the depth into MSEWall.yp, so later slices
' stop at that depth. The footing functions test each footing's point with PointIsWithinMSElines
' and scale its shear by LoadFactor_Footing; the moment variant adds lever arms into caller-held
' totals.
Imports WallDesign
Imports GeometryHelpers
Imports WallStressCalculator
Imports FootingLoadFactors
Imports TrainTrackLoadModule.TrainLoadCalculator
Imports BinaryResources

Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Sums trapezoidal slices from index swic + GetInt(0) down to the point at depth. It
        ''' returns the total force and writes the summed moment into MomentToReturn. The top of
        ''' each slice reads sig_FxFromLoads and the bottom reads sig_fx, both in column iZone.
        ''' </summary>
        Public Shared Function MSE_RTline_FX_MOM_FromValues(ByVal MSEWall As SectionGeometry.RtLine, ByRef iZone As Integer, ByRef swic As Integer, ByRef depth As Double, ByRef MomentToReturn As Double, ByRef zero_distance As Double, ByRef sig_fx As Double(,), ByRef sig_FxFromLoads As Double(,)) As Double

            MomentToReturn = GetDouble(8)
            Dim SS_FX As Double = GetDouble(8)

            ' d1 is the point Find_iAtEL picks for depth. Which of the branches below runs depends
            ' on whether depth equals that point's elevation or lies above or below it.
            Dim d1 As Integer = Find_iAtEL(MSEWall.yp, depth)
            Dim wall_N_index As Integer = MSEWall.xp.GetUpperBound(GetInt(1))
            ' A depth below the last point's elevation pins d1 to the last index, so the whole
            ' line from swic is integrated without interpolation.
            If depth < MSEWall.yp(wall_N_index) Then d1 = wall_N_index

            Dim thickness, SS_FX_Slice, Mom_Slice, MomentSum As Double

            If d1 = wall_N_index Then
                For i = swic + GetInt(0) To d1
                    thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                    ' Trapezoid area: with a top value of 10, a bottom value of 20 and yp falling
                    ' from 8 to 6, the slice is GetDouble(17)*30*2. Math.Abs keeps the area's sign
                    ' tied to the stresses, not to the direction in which yp runs.
                    SS_FX_Slice = GetDouble(17) * (sig_FxFromLoads(i - GetInt(0), iZone) + sig_fx(i, iZone)) * Math.Abs(thickness)
                    SS_FX += SS_FX_Slice

                    ' TrapezoidRight_Center receives the slice height and its two end values. Its
                    ' result is subtracted from the top elevation to give the height at which the
                    ' slice force acts.
                    Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_FxFromLoads(i - GetInt(0), iZone), sig_fx(i, iZone))

                    ' The lever arm is that acting height measured from zero_distance, so slices
                    ' above zero_distance and slices below it add moments of opposite sign.
                    Mom_Slice = (MSEWall.yp(i - GetInt(0)) - sigSS - zero_distance) * SS_FX_Slice
                    MomentSum += Mom_Slice

                Next
            ElseIf depth < MSEWall.yp(d1) Then
                'Interpolate new sigfx value at layer change 
                sig_fx(d1 + GetInt(0), iZone) = Find_VALinBetweenX(depth, MSEWall.yp(d1 + GetInt(0)), sig_fx(d1 + GetInt(0), iZone), MSEWall.yp(d1), sig_FxFromLoads(d1, iZone))
                'Insert New El in yp
                MSEWall.yp(d1 + GetInt(0)) = depth
                ' The interpolated value is paired with sig_FxFromLoads at d1, which is the top
                ' value this slice reads. After yp(d1 + GetInt(0)) is overwritten with depth, the
                ' last slice ends exactly at depth.
                For i = swic + GetInt(0) To d1 + GetInt(0)
                    thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                    SS_FX_Slice = GetDouble(17) * (sig_FxFromLoads(i - GetInt(0), iZone) + sig_fx(i, iZone)) * Math.Abs(thickness)
                    SS_FX += SS_FX_Slice

                    Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_FxFromLoads(i - GetInt(0), iZone), sig_fx(i, iZone))

                    Mom_Slice = (MSEWall.yp(i - GetInt(0)) - sigSS - zero_distance) * SS_FX_Slice
                    MomentSum += Mom_Slice
                Next
            ElseIf depth > MSEWall.yp(d1) Then
                'Interpolate new sigfx value at layer change 
                sig_fx(d1, iZone) = Find_VALinBetweenX(depth, MSEWall.yp(d1), sig_fx(d1, iZone), MSEWall.yp(d1 - GetInt(0)), sig_FxFromLoads(d1 - GetInt(0), iZone))
                'Insert New El in yp
                MSEWall.yp(d1) = depth
                ' Here depth lies above point d1, so point d1 itself is moved up to depth and
                ' given the interpolated stress. The loop still ends at d1.
                For i = swic + GetInt(0) To d1
                    thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                    SS_FX_Slice = GetDouble(17) * (sig_FxFromLoads(i - GetInt(0), iZone) + sig_fx(i, iZone)) * Math.Abs(thickness)
                    SS_FX += SS_FX_Slice

                    Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_FxFromLoads(i - GetInt(0), iZone), sig_fx(i, iZone))

                    Mom_Slice = (MSEWall.yp(i - GetInt(0)) - sigSS - zero_distance) * SS_FX_Slice
                    MomentSum += Mom_Slice
                Next
            Else
                ' depth equals the elevation at d1, so no point is moved and the loop ends at d1.
                For i = swic + GetInt(0) To d1
                    thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                    SS_FX_Slice = GetDouble(17) * (sig_FxFromLoads(i - GetInt(0), iZone) + sig_fx(i, iZone)) * Math.Abs(thickness)
                    SS_FX += SS_FX_Slice

                    Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_FxFromLoads(i - GetInt(0), iZone), sig_fx(i, iZone))

                    Mom_Slice = (MSEWall.yp(i - GetInt(0)) - sigSS - zero_distance) * SS_FX_Slice
                    MomentSum += Mom_Slice
                Next
            End If

            ' The moment goes out through the ByRef argument, while the force is the return value.
            ' Callers need both outputs from a single call.
            MomentToReturn = MomentSum
            Return SS_FX

        End Function

        ''' <summary>
        ''' Like MSE_RTline_FX_MOM_FromValues, but the top of the range is set by the SoilShear
        ''' elevation instead of an index, and both ends of every slice read the single sig_fx
        ''' array. Both ends can be interpolated, so up to two entries of sig_fx and yp are
        ''' rewritten.
        ''' </summary>
        Public Shared Function MSE_RTline_FX_MOM_FromValues_Exact(ByVal MSEWall As SectionGeometry.RtLine, ByRef iZone As Integer, ByRef SoilShear As Double, ByRef depth As Double, ByRef MomentToReturn As Double, ByRef zero_distance As Double, ByRef sig_fx As Double(,)) As Double

            MomentToReturn = GetDouble(8)
            Dim SS_FX As Double = GetDouble(8)

            ' d3 marks the point at the SoilShear elevation, and integration starts from it.
            Dim d3 As Integer = Find_iAtEL(MSEWall.yp, SoilShear)

            Dim d1 As Integer = Find_iAtEL(MSEWall.yp, depth)
            Dim wall_N_index As Integer = MSEWall.xp.GetUpperBound(GetInt(1))
            If depth < MSEWall.yp(wall_N_index) Then d1 = wall_N_index
            ' A SoilShear or depth at or above the first point's elevation is clamped to index
            ' GetInt(1), so the range cannot start or end above the line.
            If SoilShear >= MSEWall.yp(GetInt(1)) Then d3 = GetInt(1)
            If depth >= MSEWall.yp(GetInt(1)) Then d1 = GetInt(1)

            Dim thickness, SS_FX_Slice, Mom_Slice, MomentSum As Double

            ' The untouched path runs only when the range spans the whole line, from the first
            ' point to the last. Every other case passes through the interpolation steps below.
            If d1 = wall_N_index And d3 = GetInt(1) Then
                For i = d3 + GetInt(0) To d1
                    thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                    SS_FX_Slice = GetDouble(17) * (sig_fx(i - GetInt(0), iZone) + sig_fx(i, iZone)) * Math.Abs(thickness)
                    SS_FX += SS_FX_Slice

                    Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_fx(i - GetInt(0), iZone), sig_fx(i, iZone))

                    Mom_Slice = (MSEWall.yp(i - GetInt(0)) - sigSS - zero_distance) * SS_FX_Slice
                    MomentSum += Mom_Slice
                Next
            Else
                ' First the top end is adjusted. If SoilShear is below point d3, that point is
                ' pulled down to SoilShear. If SoilShear is above it, the point before d3 is
                ' pushed up.
                If SoilShear < MSEWall.yp(d3) Then
                    'Interpolate new sigfx value at layer change 
                    sig_fx(d3, iZone) = Find_VALinBetweenX(SoilShear, MSEWall.yp(d3 + GetInt(0)), sig_fx(d3 + GetInt(0), iZone), MSEWall.yp(d3), sig_fx(d3, iZone))
                    'Insert New El in yp
                    MSEWall.yp(d3) = SoilShear
                ElseIf SoilShear > MSEWall.yp(d3) Then
                    'Interpolate new sigfx value at layer change 
                    sig_fx(d3 - GetInt(0), iZone) = Find_VALinBetweenX(SoilShear, MSEWall.yp(d3), sig_fx(d3, iZone), MSEWall.yp(d3 - GetInt(0)), sig_fx(d3 - GetInt(0), iZone))
                    'Insert New El in yp
                    MSEWall.yp(d3 - GetInt(0)) = SoilShear
                    ' After the point before d3 has been rewritten, d3 steps back one so that the
                    ' rewritten point is included in the integration range.
                    d3 += -1
                End If
                ' The bottom end is then adjusted by the same rule as in
                ' MSE_RTline_FX_MOM_FromValues. When depth lies below the last point, d1 is the
                ' last index and this guard fails; the ElseIf test also fails, so the Else loop
                ' integrates to the end with no rewrite.
                If depth < MSEWall.yp(d1) AndAlso d1 < wall_N_index Then
                    'Interpolate new sigfx value at layer change 
                    sig_fx(d1 + GetInt(0), iZone) = Find_VALinBetweenX(depth, MSEWall.yp(d1 + GetInt(0)), sig_fx(d1 + GetInt(0), iZone), MSEWall.yp(d1), sig_fx(d1, iZone))
                    'Insert New El in yp
                    MSEWall.yp(d1 + GetInt(0)) = depth
                    ' This path integrates through the rewritten point at d1 + GetInt(0). Both
                    ' trapezoid ends come from sig_fx, so the interpolated value just written is
                    ' read as a bottom value.
                    For i = d3 + GetInt(0) To d1 + GetInt(0)
                        thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                        SS_FX_Slice = GetDouble(17) * (sig_fx(i - GetInt(0), iZone) + sig_fx(i, iZone)) * Math.Abs(thickness)
                        SS_FX += SS_FX_Slice

                        Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_fx(i - GetInt(0), iZone), sig_fx(i, iZone))

                        Mom_Slice = (MSEWall.yp(i - GetInt(0)) - sigSS - zero_distance) * SS_FX_Slice
                        MomentSum += Mom_Slice
                    Next
                ElseIf depth > MSEWall.yp(d1) Then
                    'Interpolate new sigfx value at layer change 
                    sig_fx(d1, iZone) = Find_VALinBetweenX(depth, MSEWall.yp(d1), sig_fx(d1, iZone), MSEWall.yp(d1 - GetInt(0)), sig_fx(d1 - GetInt(0), iZone))
                    'Insert New El in yp
                    MSEWall.yp(d1) = depth
                    ' The bottom point d1 was moved up to depth, so the loop ends at d1.
                    For i = d3 + GetInt(0) To d1
                        thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                        SS_FX_Slice = GetDouble(17) * (sig_fx(i - GetInt(0), iZone) + sig_fx(i, iZone)) * Math.Abs(thickness)
                        SS_FX += SS_FX_Slice

                        Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_fx(i - GetInt(0), iZone), sig_fx(i, iZone))

                        Mom_Slice = (MSEWall.yp(i - GetInt(0)) - sigSS - zero_distance) * SS_FX_Slice
                        MomentSum += Mom_Slice
                    Next
                Else
                    ' depth falls exactly on point d1, so only the top end may have been
                    ' rewritten.
                    For i = d3 + GetInt(0) To d1
                        thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                        SS_FX_Slice = GetDouble(17) * (sig_fx(i - GetInt(0), iZone) + sig_fx(i, iZone)) * Math.Abs(thickness)
                        SS_FX += SS_FX_Slice

                        Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_fx(i - GetInt(0), iZone), sig_fx(i, iZone))

                        Mom_Slice = (MSEWall.yp(i - GetInt(0)) - sigSS - zero_distance) * SS_FX_Slice
                        MomentSum += Mom_Slice
                    Next
                End If
            End If

            ' As in the other integrators, the moment leaves through the ByRef argument and the
            ' force is returned.
            MomentToReturn = MomentSum
            Return SS_FX

        End Function

        ''' <summary>
        ''' Vertical counterpart of MSE_RTline_FX_MOM_FromValues. The force integration and depth
        ''' clipping are the same, with sig_FyFromLoads at slice tops and sig_fy at bottoms. The
        ''' lever arm is horizontal, taken from the line's x coordinates instead of its elevations.
        ''' </summary>
        Public Shared Function MSE_RTline_FY_MOM_FromValues(ByVal MSEWall As SectionGeometry.RtLine, ByRef iZone As Integer, ByRef swic As Integer, ByRef depth As Double, ByRef MomentToReturn As Double, ByRef zero_distance As Double, ByRef sig_fy As Double(,), ByRef sig_FyFromLoads As Double(,)) As Double
            MomentToReturn = GetDouble(8)
            Dim SS_FY As Double = GetDouble(8)

            Dim d1 As Integer = Find_iAtEL(MSEWall.yp, depth)

            Dim wall_N_index As Integer = MSEWall.xp.GetUpperBound(GetInt(1))
            ' A depth below the last point pins d1 to the last index and skips interpolation, as
            ' in the Fx version.
            If depth < MSEWall.yp(wall_N_index) Then d1 = wall_N_index

            Dim thickness, SS_FY_Slice, Mom_Slice, MomentSum As Double

            If d1 = wall_N_index Then
                For i = swic + GetInt(0) To d1
                    thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                    ' The slice force has the same trapezoid area as in the Fx version: half-sum
                    ' style weighting of the top and bottom stresses times the absolute slice
                    ' height.
                    SS_FY_Slice = GetDouble(17) * (sig_FyFromLoads(i - GetInt(0), iZone) + sig_fy(i, iZone)) * Math.Abs(thickness)
                    SS_FY += SS_FY_Slice

                    Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_FyFromLoads(i - GetInt(0), iZone), sig_fy(i, iZone))

                    ' The acting point's x comes from moving along the slice in proportion
                    ' sigSS/thickness. For example, with x running from 0 to 4, sigSS 1 and
                    ' thickness 2, x is 2 and the arm is 2 - zero_distance.
                    Mom_Slice = ((MSEWall.xp(i - GetInt(0)) + (MSEWall.xp(i) - MSEWall.xp(i - GetInt(0))) * sigSS / thickness) - zero_distance) * SS_FY_Slice
                    MomentSum += Mom_Slice
                Next
            ElseIf depth < MSEWall.yp(d1) Then
                'Interpolate new sigfy value at layer change 
                sig_fy(d1 + GetInt(0), iZone) = Find_VALinBetweenX(depth, MSEWall.yp(d1 + GetInt(0)), sig_fy(d1 + GetInt(0), iZone), MSEWall.yp(d1), sig_FyFromLoads(d1, iZone))
                'Insert New El in yp
                MSEWall.yp(d1 + GetInt(0)) = depth
                ' depth lies below point d1, so the next point is moved up to depth and given the
                ' stress interpolated against sig_FyFromLoads at d1. The loop then includes that
                ' point.
                For i = swic + GetInt(0) To d1 + GetInt(0)
                    thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                    SS_FY_Slice = GetDouble(17) * (sig_FyFromLoads(i - GetInt(0), iZone) + sig_fy(i, iZone)) * Math.Abs(thickness)
                    SS_FY += SS_FY_Slice

                    Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_FyFromLoads(i - GetInt(0), iZone), sig_fy(i, iZone))

                    Mom_Slice = ((MSEWall.xp(i - GetInt(0)) + (MSEWall.xp(i) - MSEWall.xp(i - GetInt(0))) * sigSS / thickness) - zero_distance) * SS_FY_Slice
                    MomentSum += Mom_Slice
                Next
            ElseIf depth > MSEWall.yp(d1) Then
                'Interpolate new sigfy value at layer change 
                sig_fy(d1, iZone) = Find_VALinBetweenX(depth, MSEWall.yp(d1), sig_fy(d1, iZone), MSEWall.yp(d1 - GetInt(0)), sig_FyFromLoads(d1 - GetInt(0), iZone))
                'Insert New El in yp
                MSEWall.yp(d1) = depth
                ' depth lies above point d1, so d1 is moved to depth and the loop ends there.
                For i = swic + GetInt(0) To d1
                    thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                    SS_FY_Slice = GetDouble(17) * (sig_FyFromLoads(i - GetInt(0), iZone) + sig_fy(i, iZone)) * Math.Abs(thickness)
                    SS_FY += SS_FY_Slice

                    Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_FyFromLoads(i - GetInt(0), iZone), sig_fy(i, iZone))

                    Mom_Slice = ((MSEWall.xp(i - GetInt(0)) + (MSEWall.xp(i) - MSEWall.xp(i - GetInt(0))) * sigSS / thickness) - zero_distance) * SS_FY_Slice
                    MomentSum += Mom_Slice
                Next
            Else
                ' depth falls exactly on point d1, so no point is rewritten.
                For i = swic + GetInt(0) To d1
                    thickness = MSEWall.yp(i - GetInt(0)) - MSEWall.yp(i)
                    SS_FY_Slice = GetDouble(17) * (sig_FyFromLoads(i - GetInt(0), iZone) + sig_fy(i, iZone)) * Math.Abs(thickness)
                    SS_FY += SS_FY_Slice

                    Dim sigSS As Double = TrapezoidRight_Center(thickness, sig_FyFromLoads(i - GetInt(0), iZone), sig_fy(i, iZone))

                    Mom_Slice = ((MSEWall.xp(i - GetInt(0)) + (MSEWall.xp(i) - MSEWall.xp(i - GetInt(0))) * sigSS / thickness) - zero_distance) * SS_FY_Slice
                    MomentSum += Mom_Slice
                Next
            End If

            MomentToReturn = MomentSum
            Return SS_FY
        End Function


        ''' <summary>
        ''' Returns True when the point lies on or above the governing line. Inside the x range
        ''' bounded by wc_right's ends and a surface x, that line is wc_right; outside it, the line
        ''' is wc_left.
        ''' </summary>
        Public Shared Function PointIsWithinMSElines(ByRef pointX As Double, ByRef pointY As Double, ByRef wc_left As SectionGeometry.RtLine, ByRef wc_right As SectionGeometry.RtLine, ByRef stage As StageListHelpers.StageSettings, ByRef wallZI As Integer) As Boolean
            ' The surface x that widens the range is the first RightSurface point's X. When wallZI
            ' is above GetInt(1), the last LeftSurface point's X is used instead.
            Dim qYToUse As Double = stage.RightSurface(GetInt(1)).X 'Check for wall condition 
            If wallZI > GetInt(1) Then
                qYToUse = stage.LeftSurface(stage.LeftSurface.GetUpperBound(GetInt(1))).X
            End If
            ' loweX and highX are taken with Min and Max, so the test works whichever way wc_right
            ' runs. For example, with ends at 10 and 0 and a surface x of 4, the range is 0 to 10.
            Dim loweX As Double = Math.Min(Math.Min(wc_right.xp(GetInt(1)), wc_right.xp(wc_right.np)), qYToUse)
            Dim highX As Double = Math.Max(Math.Max(wc_right.xp(GetInt(1)), wc_right.xp(wc_right.np)), qYToUse)

            Dim valAY As Double
            Dim valAY2 As Double

            If pointX >= loweX And pointX <= highX Then
                ' Find_VALatX fills valAY2 with the line's elevation at pointX. If it reports no
                ' value, the code falls through to the final False.
                If Find_VALatX(wc_right.xp, wc_right.yp, pointX, valAY2, GetInt(1)) Then
                    If pointY >= valAY2 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                ' Outside the range, the point is tested against wc_left. A point at x 12 with y 3
                ' over a left line elevation of 2 returns True.
                If Find_VALatX(wc_left.xp, wc_left.yp, pointX, valAY, GetInt(1)) Then
                    If pointY >= valAY Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If

            ' This is reached only when the Find_VALatX call returned False, so a point beyond
            ' either line's extent counts as outside.
            Return False
        End Function

        ''' <summary>
        ''' Places every load type of the design section onto MSEWall for zone iZone, in a fixed
        ''' order: surcharges, then footings, then buildings, then each train. Each group is skipped
        ''' when its count does not exceed GetInt(1).
        ''' </summary>
        Public Shared Sub MSE_PassSurchargesToRTline(ByRef MSEWall As SectionGeometry.RtLine, ByRef iZone As Integer, ByRef stage As StageListHelpers.StageSettings, ByRef wall As WallAnalysis.RetainingWall, ByRef loads As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel, ByRef itscore As Double, ByRef PYTranslator As WallAnalysis.WallSolver, ByVal stageInt As Integer, ByRef analysisOptions As FlowBoundaryHelpers.AnalysisOptions, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef npI As Integer, ByRef AtRTLine As Boolean, ByRef wy As Double, ByVal Incorporate_Traffic As Boolean, ByRef zoneI As Integer, ByVal calculateFS As Boolean)

            ' The active wall height is passed to the footing and building routines as
            ' features_width. It is floored at GetDouble(9), so a wall whose top and bottom
            ' coincide still gives a positive width.
            Dim features_width As Double = stage.WallTopActive - stage.WallBottomActive
            features_width = Math.Max(features_width, GetDouble(9))

            If loads.Surcharges.Count > GetInt(1) Then
                ' Surcharges receive both Incorporate_Traffic and AtRTLine directly.
                RT_Line_PlaceQy_Surcharges(MSEWall, loads.Surcharges, iZone, stage, wall, project, soilCodes, npI, loads, Incorporate_Traffic, AtRTLine, wy, calculateFS)
            End If

            ' Footings and buildings get a traffic flag taken from AtRTLine, not from
            ' Incorporate_Traffic. The train calls below use Incorporate_Traffic instead.
            Dim includeTraffic As Boolean = False
            If AtRTLine Then includeTraffic = True

            If project.Footings.Count > GetInt(1) Then
                Calc_RT_LineFootingsSur(iZone, MSEWall, project.Footings, PYTranslator, wall.X, wall.Y, stage, loads.ProjectInfo.UnitSystem, soilLayers, loads, soilCodes, wall, project, features_width, includeTraffic)
            End If

            If project.FoundationElements.Count > GetInt(1) Then
                Calc_RT_Line_BuildingsSur(iZone, project.FoundationElements, MSEWall, PYTranslator, wall.X, wall.Y, stage, loads.ProjectInfo.UnitSystem, soilLayers, loads, soilCodes, wall, project, features_width, includeTraffic)
            End If


            If loads.Trains.Count > GetInt(1) Then
                ' For each train, the embankment load is placed before the track stage loads. Both
                ' calls get the same fixed GetDouble(9) width instead of features_width.
                For Each t In loads.Trains
                    Call TrainTrackLoadModule.TrainLoadCalculator.PlaceTrainEmbankmentLoadOnRTline(t, MSEWall, iZone, PYTranslator, stage, stageInt, loads, soilCodes, npI, zoneI, AtRTLine, wy, GetInt(1) <> 0, Nothing, GetInt(1), soilLayers, wall, GetDouble(9), Nothing, project, Incorporate_Traffic)


                    Call TrainTrackLoadModule.TrainLoadCalculator.PlaceTrainTrackStageLoadsOnRTLine(t, MSEWall, iZone, PYTranslator, stage, stageInt, loads, soilCodes, npI, zoneI, AtRTLine, wy, GetInt(1) <> 0, Nothing, GetInt(1), soilLayers, wall, GetDouble(9), Nothing, project, Incorporate_Traffic)
                Next
            End If

        End Sub


        ''' <summary>
        ''' Adds up the horizontal shear that each footing in PathList transfers inside the MSE
        ''' zone. An empty list returns GetDouble(8) without calling the base routine.
        ''' </summary>
        Public Shared Function MSE_FootingLoadFxComponentsWithin(ByRef wc_left As SectionGeometry.RtLine, ByRef wc_right As SectionGeometry.RtLine, ByRef loads As SummaryTableBuilder.DesignSection, ByRef fi As Integer, ByRef PathList As List(Of FootingModule.Footing), ByVal zi As Integer, ByRef stage As StageListHelpers.StageSettings, _
                                                               ByRef project As CountryLookup.ProjectModel, ByRef PYTranslator As WallAnalysis.WallSolver, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef npI As Integer, ByRef AtRTLine As Boolean, ByVal AngleFromY As Double) As Double

            If PathList.Count = 0 Then Return GetDouble(8)
            Dim WithinSum As Double
            ' i starts at -1 and rises by GetInt(0) per footing. It is passed as el, the footing's
            ' position in PathList.
            Dim i As Integer = -1
            For Each item In PathList
                i += GetInt(0)
                WithinSum += MSE_FootingLoadFxComponentsWithinBase(wc_left, wc_right, loads, fi, item, zi, stage, project, PYTranslator, soilCodes, i, npI, AtRTLine, AngleFromY)
            Next

            Return WithinSum

        End Function


        ''' <summary>
        ''' Returns one footing's horizontal force inside the band between the wall lines, scaled by
        ''' its load factor. Through the optional ByRef arguments it also reports a pressure-based
        ''' stress in sig_fx and the test point's x in sig_fxNoFS.
        ''' </summary>
        Public Shared Function MSE_FootingLoadFxComponentsWithinBase(ByRef wc_left As SectionGeometry.RtLine, ByRef wc_right As SectionGeometry.RtLine, ByRef loads As SummaryTableBuilder.DesignSection, ByRef fi As Integer, ByRef pathFooting As FootingModule.Footing, ByVal zi As Integer, ByRef stage As StageListHelpers.StageSettings, _
                                                               ByRef project As CountryLookup.ProjectModel, ByRef PYTranslator As WallAnalysis.WallSolver, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByVal el As Integer, ByRef npI As Integer, ByRef AtRTLine As Boolean, ByVal AngleFromY As Double, _
                                                               Optional ByRef sig_fx As Double = 0.0, Optional ByRef sig_fxNoFS As Double = 0.0) As Double

            ' Clamping fi to IsActive's upper bound lets a stage index beyond the footing's arrays
            ' reuse its last entry. The same ii is later used to read ShearX, ShearY and
            ' Pressures.
            Dim ii As Integer = Math.Min(fi, pathFooting.IsActive.GetUpperBound(GetInt(1)))
            If Not pathFooting.IsActive(ii) Then Return GetDouble(8)
            If Not loads.FootingIsApplicableToDS(pathFooting) Then Return GetDouble(8)
            ' Footings with piles contribute nothing here, just like inactive footings and
            ' footings not applicable to the section.
            If pathFooting.Piles.Count > GetInt(1) Then Return GetDouble(8)

            Dim fpath As List(Of SlabReinforcement.SlabPoint)
            fpath = pathFooting.ReturnAdjustedPath(loads.Walls(GetInt(1)).MyWall.X, loads.Walls(GetInt(1)).MyWall.Y, loads.AngleFromY, fi)

            Dim TestPointX, TestPointY As Double
            ' The test point combines path vertices GetInt(1) and GetInt(3) with the GetDouble(17)
            ' weight. Only this single point decides whether the footing counts.
            TestPointX = GetDouble(17) * (fpath(GetInt(1)).X + fpath(GetInt(3)).X)
            TestPointY = GetDouble(17) * (fpath(GetInt(1)).Y + fpath(GetInt(3)).Y)

            ' This is written before the inside test, so a caller gets the test x even when the
            ' footing is later rejected.
            sig_fxNoFS = TestPointX
            Dim pointisOnLine As Boolean
            If PointIsWithinMSElines(TestPointX, TestPointY, wc_left, wc_right, stage, zi) Then pointisOnLine = True
            If Not pointisOnLine Then Return GetDouble(8)

            Dim ang As Double = FindAnglefromX(fpath(GetInt(0)), fpath(GetInt(1)))
            ' The shear is projected onto the direction of the path edge from vertex GetInt(0) to
            ' vertex GetInt(1). Vx is therefore the shear component along that edge.
            Dim Vx As Double = pathFooting.ShearX(ii) * Math.Cos(ang) + pathFooting.ShearY(ii) * Math.Sin(ang)

            Dim maxXValue, minXValue As Double
            ' The x limits use the first point of both lines and the last point of wc_right. These
            ' are the same points PointIsWithinMSElines uses for its range.
            maxXValue = Math.Max(wc_left.xp(GetInt(1)), wc_right.xp(GetInt(1)))
            maxXValue = Math.Max(maxXValue, wc_right.xp(wc_right.np))
            minXValue = Math.Min(wc_left.xp(GetInt(1)), wc_right.xp(GetInt(1)))
            minXValue = Math.Min(minXValue, wc_right.xp(wc_right.np))
            Dim bndry As Double = PYTranslator.Spacing
            ' A spacing equal to GetDouble(8) is replaced by GetDouble(9) before it becomes a
            ' divisor below.
            If bndry = GetDouble(8) Then bndry = GetDouble(9)

            ' The y band is centred on zero, with its half-width tied to the spacing.
            Dim maxY_withinLimits As Double = bndry / GetDouble(11)
            Dim minY_withinLimits As Double = -bndry / GetDouble(11)

            Dim footingArea As Double = pathFooting.BaseWidthX * pathFooting.BaseWidthY
            Dim footingArea_WIthinBndry As Double = Path_Area_WithinBoundaries(fpath, maxXValue, minXValue, maxY_withinLimits, minY_withinLimits)
            ' The share of the footing area inside the box is capped at GetDouble(9) and spread
            ' over the spacing. For example, if half the area lies inside and the cap does not
            ' apply, Fx_points is Vx times 0.5 times GetDouble(9)/bndry.
            Dim Fx_points As Double = Vx * Math.Min(footingArea_WIthinBndry / footingArea, GetDouble(9)) * (GetDouble(9) / bndry)
            Dim ObjectType As String
            Dim KLCDL As Double = LoadFactor_Footing(fi, pathFooting, el, loads, stage, soilCodes, npI, ObjectType, zi, AtRTLine, AngleFromY, TestPointX)

            Dim Fx_retval As Double = Fx_points * KLCDL

            ' The stress reported to callers uses the footing pressure in place of the shear, with
            ' the same area share, load factor and spacing.
            sig_fx = pathFooting.Pressures(ii) * Math.Min(footingArea_WIthinBndry / footingArea, GetDouble(9)) * KLCDL / bndry

            Return Fx_retval


        End Function


        ''' <summary>
        ''' Same sum as MSE_FootingLoadFxComponentsWithin, but it also adds each footing's moment
        ''' terms into SumM and SumV. These totals are added to, not reset, so the caller supplies
        ''' their starting values.
        ''' </summary>
        Public Shared Function MSE_FootingLoadFxComponentsWithinAndMoment(ByRef wc_left As SectionGeometry.RtLine, ByRef wc_right As SectionGeometry.RtLine, ByRef loads As SummaryTableBuilder.DesignSection, ByRef fi As Integer, ByRef PathList As List(Of FootingModule.Footing), ByVal zi As Integer, ByRef stage As StageListHelpers.StageSettings, _
                                                               ByRef project As CountryLookup.ProjectModel, ByRef PYTranslator As WallAnalysis.WallSolver, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef npI As Integer, ByRef AtRTLine As Boolean, ByVal AngleFromY As Double, ByRef zeroLoc As Double, ByRef zeroLocV As Double, ByRef SumM As Double, ByRef SumV As Double) As Double

            If PathList.Count = 0 Then Return GetDouble(8)
            Dim WithinSum As Double
            Dim i As Integer = -1

            For Each item In PathList
                i += GetInt(0)
                ' Inactive footings are skipped here, before the base call, so they add nothing to
                ' any of the three totals.
                Dim ii As Integer = Math.Min(fi, item.IsActive.GetUpperBound(GetInt(1)))
                If item.IsActive(ii) Then
                    Dim sig_fx As Double = GetDouble(8)
                    Dim sig_fxNoFS As Double = GetDouble(8)
                    Dim Fx As Double = GetDouble(8)
                    Fx = MSE_FootingLoadFxComponentsWithinBase(wc_left, wc_right, loads, fi, item, zi, stage, project, PYTranslator, soilCodes, i, npI, AtRTLine, AngleFromY, sig_fx, sig_fxNoFS)
                    WithinSum += Fx

                    ' sig_fxNoFS holds the footing's test x, so SumM weights the reported stress
                    ' by its horizontal distance from zeroLoc. A rejected footing leaves sig_fx at
                    ' its initial GetDouble(8).
                    SumM += sig_fx * Math.Abs(sig_fxNoFS - zeroLoc)
                    ' SumV weights the returned force by the vertical distance from the footing
                    ' base to zeroLocV.
                    SumV += Fx * Math.Abs(item.BaseElevation - zeroLocV)
                End If

            Next

            Return WithinSum


        End Function

        ''' <summary>
        ''' Adds up the sliding resistance along wc_left, segment by segment, for zone zii. In each
        ''' segment the weaker of the two lines' cohesion-plus-friction governs, and the QLy terms
        ''' at each point add normal load times friction.
        ''' </summary>
        Public Shared Function RT_LineBaseResistance(ByRef wc_left As SectionGeometry.RtLine, ByVal wc_right As SectionGeometry.RtLine, ByRef zii As Integer) As Double
            Dim retval As Double
            ' The first point's QLy term is added before the loop, because the loop's QLy terms
            ' start at the following point.
            retval += wc_left.QLy(GetInt(1), zii) * Math.Tan(wc_left.frj(GetInt(1)))

            Dim sumNormal As Double
            For i = GetInt(0) To wc_left.np

                ' Segment length is taken in plan only, as the absolute x difference, so lines
                ' running in either direction give positive lengths.
                Dim Delx As Double = Math.Abs(wc_left.xp(i) - wc_left.xp(i - GetInt(0)))

                Dim leftCohesion As Double = Delx * GetDouble(17) * (wc_left.cj(i - GetInt(0)) + wc_left.ci(i))
                Dim rightCohesion As Double = Delx * GetDouble(17) * (wc_right.cj(i - GetInt(0)) + wc_right.ci(i))


                ' Friction averages the two ends of the segment: tan of the friction angle times
                ' the normal stress sve + qy. The normal stress is floored at GetDouble(8), so
                ' tension adds no friction.
                Dim leftFriction As Double = GetDouble(17) * Delx * (Math.Tan(wc_left.frj(i - GetInt(0))) * Math.Max(wc_left.sve(i - GetInt(0), zii) + wc_left.qy(i - GetInt(0), zii), GetDouble(8)) + Math.Tan(wc_left.fri(i)) * Math.Max(wc_left.sve(i, zii) + wc_left.qy(i, zii), GetDouble(8)))
                ' The right side applies wc_right's friction angles to wc_left's normal stresses,
                ' so both sides are compared under the same loading.
                Dim rightFriction As Double = GetDouble(17) * Delx * (Math.Tan(wc_right.frj(i - GetInt(0))) * Math.Max(wc_left.sve(i - GetInt(0), zii) + wc_left.qy(i - GetInt(0), zii), GetDouble(8)) + Math.Tan(wc_right.fri(i)) * Math.Max(wc_left.sve(i, zii) + wc_left.qy(i, zii), GetDouble(8)))


                ' The weaker side governs. For example, with a left total of 30 and a right total
                ' of 25, 25 is added.
                retval += Math.Min(leftCohesion + leftFriction, rightCohesion + rightFriction)

                ' Each point's QLy term uses the smaller of the two lines' fri angles at that
                ' point.
                retval += wc_left.QLy(i, zii) * Math.Tan(Math.Min(wc_left.fri(i), wc_right.fri(i)))

                sumNormal += Delx * (Math.Max(wc_left.sve(i - GetInt(0), zii) + wc_left.qy(i - GetInt(0), zii), GetDouble(8)) + Math.Max(wc_left.sve(i, zii) + wc_left.qy(i, zii), GetDouble(8))) * GetDouble(17)


            Next

            Return retval


        End Function

    End Class

End Module
