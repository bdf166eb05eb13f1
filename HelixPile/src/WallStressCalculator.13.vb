' Computes heel and toe equilibrium sums for a retaining wall, adds line-load moments and forces
' into left and right accumulators, and adds footing surcharge pressures into the wall's line
' segments. The heel and toe routines integrate trapezoidal pressure diagrams along segment points
' (xp) and add point loads, self-weight blocks, an extra load and anchor components. Each routine
' returns a resisting moment and a force through ByRef outputs. The line-load routines come as two
' overload pairs: one scales by a single factor, the other by factors from a soil code case, and
' each plural routine sends permanent and non-permanent loads to separate accumulators. The
' footing routines run from buildings to footing lists to single footings, each adding its
' pressures into the qy column of the active case. Option Strict Off lets the file use implicit
' narrowing conversions and late binding.
Option Strict Off

Partial Friend Module WallStressCalculator

    ''' <summary>
    ''' Calculate equilibrium (moment and force) based on Method of Mobilized Vertical Stresses
    ''' </summary>
    Public Function Calc_RT_HeelMV_GeneralSoilCodeFactored(ByVal i_LE_Coord As Integer, ByRef WallProp As WallData,
                                            ByRef gam_s_is_1_Replace_0_ONLY_for_TOE As Double,
                                            ByRef GLDv_Resist As Double,
                                            ByRef GRDv_Drive As Double,
                                            ByRef Additional_Load As Double,
                                            ByRef IS_Moment_Include_Weight As Boolean,
                                            ByRef i_Top_Coord_of_Sheeting As Integer,
                                            ByRef files_For_Anchors As List(Of SoilReinforcement.Support),
                                            ByRef i_Wall_Case_Index As Integer,
                                            ByRef EXCV_DATA As ProjectInfoHelper.ProjectInfo2,
                                            ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet,
                                            ByRef SubSoilCase As WallAnalysis.RetainingWall,
                                            ByRef SUBS As List(Of EarthPressure.SoilLayer2),
                                            ByRef STG As StageListHelpers.StageSettings,
                                            ByRef SLD_Print As SummaryTableBuilder.DesignSection,
                                            ByRef PQ_Stages As CountryLookup.ProjectModel,
                                            ByRef RaiseEx As BoringHelpers.Boring,
                                            ByRef WTs As FlowBoundaryHelpers.AnalysisOptions,
                                            Optional AllowUpliftinMasonrySTR As Boolean = False) As Boolean

        ''Local
        Dim Uplift_Force As Double
        ' The uplift totals collect the pressure under the base from segments flagged IsAtBot.
        ' They are subtracted from the heel sums once all segments have been scanned.
        Dim Uplift_Moment As Double
        ' Sum_Moment and Sum_Force start at zero and are copied into GLDv_Resist and GRDv_Drive
        ' after the Try, whether it succeeds or fails. When UseHeel is False, both outputs end as
        ' zero.
        Dim Sum_Moment As Double
        Dim Sum_Force As Double
        Dim Uplift_Load As Double
        Dim i_Cur_Curve As Integer
        Dim End_x As Integer
        Dim jp As Integer
        ' Total_Ph becomes the x of the last point of segment 1. Every heel moment arm is measured
        ' from it.
        Dim Total_Ph As Double
        Dim xPress_at_WH_Bot_Of_Heel_Force_Hor_Top As Double
        Dim dx_Load As Double
        Dim ha As Double
        Dim hb As Double
        Dim hAvg As Double
        Dim Dist As Double
        Dim Net_EQ_y As Double

        ' This divisor scales the reinforcement cover before the cover is subtracted from the heel
        ' thickness. The value read from the resource table is replaced by the project Scale when
        ' i_Top_Coord_of_Sheeting is 3 or more.
        Dim Rebar_Divisor As Integer = BinaryResources.GetInt(23)

        ' Both outputs are reset before any work. An early Return therefore leaves zeros rather
        ' than the caller's old values.
        GLDv_Resist = 0.0
        GRDv_Drive = 0.0

        If i_Top_Coord_of_Sheeting >= 3 Then
            ' CInt rounds a fractional Scale to the nearest integer, and halves go to the even
            ' integer, so 2.5 becomes 2.
            Rebar_Divisor = CInt(EXCV_DATA.Scale)
        End If

        Try

            ' With no heel, the Try only sets the result to True.
            If WallProp.UseHeel Then

                Dim Kstar As Double = 1.0
                ' Kstar multiplies only the soil stress sy in the top-of-heel diagram. It is not
                ' applied to the uplift pass or the point loads.
                Kstar = SoilCodes.Cases(0).ReturnBackFillFactor()

                Dim Facotr_ApplyOnHorLoads As Double = 1.0
                ' This factor is applied only to the self-weight block, which is heel thickness
                ' times width times gam_s.
                Facotr_ApplyOnHorLoads = SoilCodes.Cases(0).ReturnGravityWallFactor()

                Dim Wall_Test As New WallData

                ' All later reads use Wall_Test: the qy reset, the Calc_RT_Wall_Sur call and both
                ' integrations. WallProp is used only as the source of the copy.
                Call Copy_RT_Wall(WallProp, Wall_Test)

                End_x = WallProp.LineSegments.GetUpperBound(0)
                ' Wall_Test gets the same segment upper bound as WallProp, so segment indices
                ' match one to one in the copy loop.
                ReDim Wall_Test.LineSegments(End_x)

                Dim Uplift_Factor As Double

                For iCurve = 0 To WallProp.LineSegments.GetUpperBound(0)

                    Call WallProp.Copy_RT_LineBasic(WallProp.LineSegments(iCurve), Wall_Test.LineSegments(iCurve))
                    Call WallProp.Copy_RT_LineResults(WallProp.LineSegments(iCurve), Wall_Test.LineSegments(iCurve))

                    ' Clearing qy to zero at every point means the qy values read by the heel loop
                    ' are only those left by the following Calc_RT_Wall_Sur call.
                    Call GeometryHelpers.DoubleArraySetVal(Wall_Test.LineSegments(iCurve).qy, 0.0)

                Next

                ''Get Equivalent Earth Pressure Diagram
                Call Calc_RT_Wall_Sur(i_LE_Coord, Wall_Test, SubSoilCase,
                                      SubSoilCase.X, SubSoilCase.Y, STG, WTs, RaiseEx,
                                      i_Top_Coord_of_Sheeting, SUBS, SLD_Print, SoilCodes, PQ_Stages, True)

                ' Segment index 1 is used as the top-of-heel diagram, so LineSegments must hold at
                ' least two entries.
                i_Cur_Curve = 1

                ' Return leaves the Try directly and skips the final assignments, so GLDv_Resist
                ' and GRDv_Drive keep the zeros set at the start.
                If Wall_Test.LineSegments(i_Cur_Curve).xp Is Nothing Then Return False

                End_x = Wall_Test.LineSegments(i_Cur_Curve).xp.GetUpperBound(0)
                ' The last x of segment 1 is the moment reference point. It is also where the
                ' force cut-off starts when weight is not included.
                Total_Ph = Wall_Test.LineSegments(i_Cur_Curve).xp(End_x)

                If IS_Moment_Include_Weight Then

                    ' Effective depth is the heel thickness minus the last reinforcement's cover
                    ' scaled by Rebar_Divisor. For example, Th = 0.6 with a scaled cover of 0.05
                    ' gives 0.55.
                    Net_EQ_y = Wall_Test.Th - Wall_Test.GetReinforcementCover(Wall_Test.Reinforcements.Count - 1) / Rebar_Divisor

                    ' The force cut-off moves back from Total_Ph by half the effective depth. With
                    ' Total_Ph = 3.0 and Net_EQ_y = 0.55, the cut-off is 2.725, and only loads
                    ' starting at or left of it count toward the force.
                    xPress_at_WH_Bot_Of_Heel_Force_Hor_Top = Total_Ph - Net_EQ_y / 2.0

                Else

                    xPress_at_WH_Bot_Of_Heel_Force_Hor_Top = Total_Ph

                End If

                ' A cut-off at or left of the first node would exclude every load, so it is
                ' replaced by the x of node 3.
                If xPress_at_WH_Bot_Of_Heel_Force_Hor_Top <= Wall_Test.NodeX(0) Then xPress_at_WH_Bot_Of_Heel_Force_Hor_Top = Wall_Test.NodeX(3)

                ' Each pass handles the interval between points j and j+1 of segment 1. The loop
                ' stops one short of End_x because jp reaches End_x.
                For j = 0 To End_x - 1

                    jp = j + 1

                    'calculate all entities
                    Dist = Math.Abs(Wall_Test.LineSegments(i_Cur_Curve).xp(jp) - Wall_Test.LineSegments(i_Cur_Curve).xp(j))

                    '' just 1 Meter of it
                    ha = Wall_Test.LineSegments(i_Cur_Curve).sy(j, i_LE_Coord) * Kstar +
                        Wall_Test.LineSegments(i_Cur_Curve).qy(j, i_LE_Coord) +
                        Wall_Test.LineSegments(i_Cur_Curve).up(j, i_LE_Coord) - Wall_Test.LineSegments(i_Cur_Curve).EQy(j, i_LE_Coord)

                    ' The stress at each end is soil stress times Kstar, plus surcharge qy, plus
                    ' up, minus EQy. All values are read from the i_LE_Coord column.
                    hb = Wall_Test.LineSegments(i_Cur_Curve).sy(jp, i_LE_Coord) * Kstar +
                        Wall_Test.LineSegments(i_Cur_Curve).qy(jp, i_LE_Coord) +
                        Wall_Test.LineSegments(i_Cur_Curve).up(jp, i_LE_Coord) - Wall_Test.LineSegments(i_Cur_Curve).EQy(jp, i_LE_Coord)

                    ' The interval load is the trapezoid area; for example, Dist 0.5, ha 20 and hb
                    ' 30 give 12.5. Its centroid from TrapezoidRight_Center plus xp(j) gives the
                    ' moment arm to Total_Ph. For the force, the whole interval counts if its
                    ' start point is at or before the cut-off, even when the interval straddles
                    ' it.
                    dx_Load = 0.5 * Dist * (ha + hb)

                    'calculate applied loads by the soil pressure
                    hAvg = GeometryHelpers.TrapezoidRight_Center(Dist, ha, hb) + Wall_Test.LineSegments(i_Cur_Curve).xp(j)

                    ''Top of Heel diagram
                    Sum_Moment += dx_Load * Math.Abs(Total_Ph - hAvg)

                    ''check if this load is on top of heel or not
                    If Wall_Test.LineSegments(i_Cur_Curve).xp(j) <= xPress_at_WH_Bot_Of_Heel_Force_Hor_Top Then
                        ''Bot of Heel diagram
                        Sum_Force += dx_Load
                    End If

                Next

                ' By default the base pressure includes the soil stress sy.
                Uplift_Factor = 1.0
                If AllowUpliftinMasonrySTR Then
                    ' When masonry uplift is allowed, sy is dropped from the base pressure and
                    ' only the up term remains.
                    Uplift_Factor = 0.0
                End If

                '' concrete uplift (weight)
                For i_Cur_Curve = 0 To Wall_Test.LineSegments.GetUpperBound(0)

                    ' Every segment is scanned, so a segment with no xp array raises here. The
                    ' outer Catch then returns False, with the partial sums still written out.
                    End_x = Wall_Test.LineSegments(i_Cur_Curve).xp.GetUpperBound(0)

                    ' Only segments flagged as bottom at index 0 of IsAtBot contribute. Index 0 is
                    ' used here, not i_LE_Coord.
                    If Wall_Test.LineSegments(i_Cur_Curve).IsAtBot Is Nothing = False Then

                        ''pressure of wall at bot of heel
                        If Wall_Test.LineSegments(i_Cur_Curve).IsAtBot(0) = True Then

                            ' A segment whose first and last x match has no horizontal length and
                            ' would add nothing, so it is skipped.
                            If Wall_Test.LineSegments(i_Cur_Curve).xp(0) <> Wall_Test.LineSegments(i_Cur_Curve).xp(Wall_Test.LineSegments(i_Cur_Curve).xp.GetUpperBound(0)) Then

                                For j = 0 To End_x - 1

                                    jp = j + 1

                                    'calculate all entities
                                    Dist = Math.Abs(Wall_Test.LineSegments(i_Cur_Curve).xp(jp) - Wall_Test.LineSegments(i_Cur_Curve).xp(j))

                                    '' just 1 Meter of it
                                    ha = Wall_Test.LineSegments(i_Cur_Curve).sy(j, i_LE_Coord) * Uplift_Factor +
                                        Wall_Test.LineSegments(i_Cur_Curve).up(j, i_LE_Coord)

                                    hb = Wall_Test.LineSegments(i_Cur_Curve).sy(jp, i_LE_Coord) * Uplift_Factor +
                                         Wall_Test.LineSegments(i_Cur_Curve).up(jp, i_LE_Coord)

                                    ' Trapezoid area of the base pressure over the interval, using
                                    ' the Uplift_Factor-scaled sy plus up.
                                    Uplift_Load = 0.5 * Dist * (ha + hb)

                                    ' The moment takes only intervals that end at or left of
                                    ' Total_Ph. Its arm runs from the trapezoid centroid to
                                    ' Total_Ph.
                                    If Wall_Test.LineSegments(i_Cur_Curve).xp(jp) <= Total_Ph Then

                                        ''Bot of Heel diagram
                                        hAvg = GeometryHelpers.TrapezoidRight_Center(Dist, ha, hb) + Wall_Test.LineSegments(i_Cur_Curve).xp(j)

                                        Uplift_Moment += Uplift_Load * Math.Abs(Total_Ph - hAvg)

                                    End If

                                    ' The force test here uses the interval's end point. The
                                    ' top-of-heel loop above uses the start point.
                                    If Wall_Test.LineSegments(i_Cur_Curve).xp(jp) <= xPress_at_WH_Bot_Of_Heel_Force_Hor_Top Then
                                        Uplift_Force += Uplift_Load
                                    End If

                                Next
                            End If
                        End If
                    End If
                Next

                ''bot of heel force is acting on positive x and is subtracted from heel force
                Sum_Force += -Uplift_Force
                ' The base pressure acts opposite to the top-of-heel loads, so the uplift totals
                ' are subtracted from both sums.
                Sum_Moment += -Uplift_Moment

                ''Add weight and subtract Uplift Force
                i_Cur_Curve = 1
                ' The point loads QLy are read from segment 1, the same segment used for the
                ' pressure diagram.
                End_x = Wall_Test.LineSegments(i_Cur_Curve).xp.GetUpperBound(0)

                ' This loop runs to End_x inclusive because each point carries its own
                ' concentrated value, not an interval.
                For j = 0 To End_x

                    ha = Wall_Test.LineSegments(i_Cur_Curve).QLy(j, i_LE_Coord)

                    ' QLy is taken as a point force at xp(j), with no trapezoid or centroid.
                    dx_Load = ha

                    ''Top of Heel Force
                    hAvg = Wall_Test.LineSegments(i_Cur_Curve).xp(j)

                    ' The moment arm is the distance from the point to Total_Ph.
                    Sum_Moment += dx_Load * Math.Abs(Total_Ph - hAvg)

                    ''Bot of Heel Force
                    If Wall_Test.LineSegments(i_Cur_Curve).xp(j) <= xPress_at_WH_Bot_Of_Heel_Force_Hor_Top Then
                        ' The point force counts only when the point is at or left of the force
                        ' cut-off.
                        Sum_Force += dx_Load
                    End If

                Next

                ''here we used coefficient of soil
                dx_Load = Wall_Test.Th * Math.Abs(Total_Ph - Wall_Test.NodeX(0)) * gam_s_is_1_Replace_0_ONLY_for_TOE * Facotr_ApplyOnHorLoads

                ' The heel self-weight block is Th × (Total_Ph − NodeX(0)) × gam_s × factor, with
                ' its centroid at half the width. For example, Th 0.5, width 2, gam_s 25 and
                ' factor 1 give 25, and a moment of 25 × 1 = 25.
                Sum_Moment += dx_Load * 0.5 * Math.Abs(Total_Ph - Wall_Test.NodeX(0))

                ' The force part of the weight uses only the width from the first node to the
                ' cut-off.
                dx_Load = Wall_Test.Th * Math.Abs(xPress_at_WH_Bot_Of_Heel_Force_Hor_Top - Wall_Test.NodeX(0)) * gam_s_is_1_Replace_0_ONLY_for_TOE * Facotr_ApplyOnHorLoads

                Sum_Force += dx_Load

                ' Additional_Load is added in full to the force.
                Sum_Force += Additional_Load

                ' Additional_Load's moment arm is the gap between Total_Ph and the cut-off.
                Sum_Moment += Additional_Load * Math.Abs(Total_Ph - xPress_at_WH_Bot_Of_Heel_Force_Hor_Top)

                ' An exception in the anchor loop is passed on, so the function fails. The sums
                ' reached so far are kept.
                Try

                    ' Each anchor is tested against the current load case and wall case before any
                    ' geometry check.
                    For iAnc = 0 To files_For_Anchors.Count - 1

                        'check wall index
                        If files_For_Anchors(iAnc).IsActive(i_LE_Coord) And files_For_Anchors(iAnc).WallIndex = i_Wall_Case_Index Then

                            ''Check if the anchor is located on the heel
                            If files_For_Anchors(iAnc).Elevation <= Wall_Test.NodeY(0) + Wall_Test.Th = True And files_For_Anchors(iAnc).Elevation >= Wall_Test.NodeY(0) = True Then

                                ' An anchor counts only if its elevation lies within the heel
                                ' thickness above NodeY(0) and its BaseOffset lies between the
                                ' first node and Total_Ph.
                                If files_For_Anchors(iAnc).BaseOffset >= Wall_Test.NodeX(0) = True And files_For_Anchors(iAnc).BaseOffset <= Total_Ph = True Then

                                    ' This is the vertical component per unit width, taken as
                                    ' negative. For example, an axial force of 100, spacing 2 and
                                    ' angle 30° give −(50 × 0.5) = −25.
                                    ha = -(files_For_Anchors(iAnc).AxialForces(i_LE_Coord) / files_For_Anchors(iAnc).Spacing) * Math.Sin(files_For_Anchors(iAnc).Angle * Math.PI / 180.0)

                                    Sum_Force += ha

                                    ' The arm is signed here, but the range check above keeps it
                                    ' zero or positive.
                                    Sum_Moment += ha * (Total_Ph - files_For_Anchors(iAnc).BaseOffset)

                                End If
                            End If
                        End If
                    Next

                Catch ex As Exception
                    ' Throw rethrows with the original stack, and the outer Catch turns it into a
                    ' False result.
                    Throw
                End Try

            End If

            ' Reached only when every step in the Try completed, or when the wall has no heel.
            Calc_RT_HeelMV_GeneralSoilCodeFactored = True

        Catch ex As Exception
            ' A failure keeps whatever was accumulated, and those partial sums are still written
            ' to the outputs below.
            Calc_RT_HeelMV_GeneralSoilCodeFactored = False
        End Try

        ' The outputs are assigned on both the success and failure paths.
        GLDv_Resist = Sum_Moment
        GRDv_Drive = Sum_Force

    End Function


    ''' <summary>
    ''' Calculate equilibrium (moment and force) based on Method of Mobilized Vertical Stresses
    ''' </summary>
    Public Function Calc_RT_ToeMV(ByVal i_LE_Coord As Integer, ByRef WallProp As WallData,
                                            ByRef gam_s_is_1_Replace_0_ONLY_for_TOE As Double,
                                            ByRef GLDv_Resist As Double,
                                            ByRef GRDv_Drive As Double,
                                            ByRef Additional_Load As Double,
                                            ByRef IS_Moment_Include_Weight As Boolean,
                                            ByRef i_Top_Coord_of_Sheeting As Integer,
                                            ByRef files_For_Anchors As List(Of SoilReinforcement.Support),
                                            ByRef i_Wall_Case_Index As Integer,
                                            ByRef EXCV_DATA As ProjectInfoHelper.ProjectInfo2) As Boolean

        ''Local
        Dim Y_B_Index As Integer
        ' The uplift totals hold the base pressure under the toe, which is subtracted from the toe
        ' sums.
        Dim Uplift_Force As Double
        Dim Uplift_Moment As Double
        Dim Sum_Moment As Double
        Dim Sum_Force As Double
        Dim Uplift_Load As Double
        ' If no segment matches the search below, both indices stay 0 and segment 0 is used as the
        ' toe diagram.
        Dim Y_T_Index As Integer

        Dim End_x As Integer
        Dim jp As Integer
        ' X_at_Top_of_Bot_ToePt is the toe's inner edge. It is the moment reference point for
        ' every toe moment arm.
        Dim X_at_Top_of_Bot_ToePt As Double
        Dim xPress_at_WH_Bot_Of_Toe_Force_At_BOTTOM_Of_Toe As Double
        Dim dx_Load As Double
        Dim ha As Double
        Dim hb As Double
        Dim hAvg As Double
        Dim Dist As Double
        Dim Net_EQ_y As Double

        ' The divisor is replaced by the project Clearance when i_Top_Coord_of_Sheeting is 3 or
        ' more.
        Dim Rebar_Divisor As Integer = BinaryResources.GetInt(23)

        ' The result starts as False, so an Exit Try below returns False while still writing the
        ' sums reached so far.
        Calc_RT_ToeMV = False

        If i_Top_Coord_of_Sheeting >= 3 Then
            Rebar_Divisor = CInt(EXCV_DATA.Clearance)
        End If

        Try

            If WallProp.UseToe Then

                ' The inner edge is the base end minus Xt. For example, NodeX(0) = 0, BaseWidth =
                ' 4 and Xt = 1.2 give 2.8, so the toe spans 2.8 to 4.
                X_at_Top_of_Bot_ToePt = WallProp.NodeX(0) + WallProp.BaseWidth - WallProp.Xt

                ''find Top of Toe pt
                For i = 0 To WallProp.LineSegments.GetUpperBound(0)
                    ' Segments with no yp array are skipped. A matching segment must be horizontal
                    ' at y = NodeY(0) + Th and run from the inner edge to the base end.
                    If WallProp.LineSegments(i).yp Is Nothing = False Then
                        If WallProp.LineSegments(i).yp(0) = (WallProp.NodeY(0) + WallProp.Th) And WallProp.LineSegments(i).yp(WallProp.LineSegments(i).yp.GetUpperBound(0)) = WallProp.NodeY(0) + WallProp.Th Then
                            ' The x values are compared after rounding to 2 decimals, so small
                            ' floating differences still match.
                            If Math.Round(WallProp.LineSegments(i).xp(0), 2) = Math.Round(X_at_Top_of_Bot_ToePt, 2) And Math.Round(WallProp.LineSegments(i).xp(WallProp.LineSegments(i).xp.GetUpperBound(0)), 2) = Math.Round(WallProp.NodeX(0) + WallProp.BaseWidth, 2) Then
                                Y_T_Index = i
                                Y_B_Index = Y_T_Index
                                ' The first matching segment is used for both the pressure diagram
                                ' and the point loads.
                                Exit For
                            End If
                        End If
                    End If

                Next

                ' Exit Try skips setting True, so the function returns False with zero outputs.
                If WallProp.LineSegments(Y_B_Index).xp Is Nothing Then Exit Try
                If WallProp.LineSegments(Y_B_Index).IsAtBot Is Nothing Then Exit Try
                ' End_x is the last point index of the toe diagram segment.
                End_x = WallProp.LineSegments(Y_B_Index).xp.GetUpperBound(0)

                ''REBAP for Toe which is done on the bottom of Toe
                If IS_Moment_Include_Weight Then

                    ' For the toe, the effective depth is based on the toe thickness Tt.
                    Net_EQ_y = WallProp.Tt - WallProp.GetReinforcementCover(WallProp.Reinforcements.Count - 1) / Rebar_Divisor

                    ' The toe force cut-off moves right of the inner edge by half the effective
                    ' depth, toward the base end.
                    xPress_at_WH_Bot_Of_Toe_Force_At_BOTTOM_Of_Toe = X_at_Top_of_Bot_ToePt + Net_EQ_y / 2.0

                Else

                    xPress_at_WH_Bot_Of_Toe_Force_At_BOTTOM_Of_Toe = X_at_Top_of_Bot_ToePt

                End If

                ' A cut-off at or past the base end would exclude every load, so it falls back to
                ' the inner edge.
                If xPress_at_WH_Bot_Of_Toe_Force_At_BOTTOM_Of_Toe >= WallProp.NodeX(0) + WallProp.BaseWidth Then
                    xPress_at_WH_Bot_Of_Toe_Force_At_BOTTOM_Of_Toe = X_at_Top_of_Bot_ToePt
                End If

                For j = 0 To End_x - 1

                    jp = j + 1

                    'calculate all entities
                    Dist = Math.Abs(WallProp.LineSegments(Y_B_Index).xp(jp) - WallProp.LineSegments(Y_B_Index).xp(j))

                    '' just 1 Meter of it
                    ha = WallProp.LineSegments(Y_B_Index).sy(j, i_LE_Coord) +
                        WallProp.LineSegments(Y_B_Index).qy(j, i_LE_Coord) +
                        WallProp.LineSegments(Y_B_Index).up(j, i_LE_Coord) - WallProp.LineSegments(Y_B_Index).EQy(j, i_LE_Coord)

                    ' The end stresses are summed without Kstar: sy plus qy plus up minus EQy.
                    hb = WallProp.LineSegments(Y_B_Index).sy(jp, i_LE_Coord) +
                        WallProp.LineSegments(Y_B_Index).qy(jp, i_LE_Coord) +
                        WallProp.LineSegments(Y_B_Index).up(jp, i_LE_Coord) - WallProp.LineSegments(Y_B_Index).EQy(jp, i_LE_Coord)

                    ' The trapezoid area is taken about the inner edge using its centroid. The
                    ' force counts only when the interval's start point is at or right of the
                    ' cut-off.
                    dx_Load = 0.5 * Dist * (ha + hb)

                    'calculate applied loads by the soil pressure
                    hAvg = GeometryHelpers.TrapezoidRight_Center(Dist, ha, hb) + WallProp.LineSegments(Y_B_Index).xp(j)

                    ''Top of Toe Forces
                    Sum_Moment += dx_Load * Math.Abs(X_at_Top_of_Bot_ToePt - hAvg)

                    ''These forces are on top of toe
                    If WallProp.LineSegments(Y_B_Index).xp(j) >= xPress_at_WH_Bot_Of_Toe_Force_At_BOTTOM_Of_Toe Then
                        ''Bot of Toe Forces
                        Sum_Force += dx_Load
                    End If

                Next

                ''Remove Uplift force from resistance for the Area under Toe
                For iCur_Y_Index = 0 To WallProp.LineSegments.GetUpperBound(0)

                    ' Segments lacking xp or IsAtBot are skipped here, unlike the heel's uplift
                    ' pass.
                    If WallProp.LineSegments(iCur_Y_Index).xp Is Nothing OrElse WallProp.LineSegments(iCur_Y_Index).IsAtBot Is Nothing Then Continue For

                    End_x = WallProp.LineSegments(iCur_Y_Index).xp.GetUpperBound(0)

                    ' Only segments flagged as bottom at index 0 of IsAtBot contribute.
                    If WallProp.LineSegments(iCur_Y_Index).IsAtBot(0) = True Then

                        ' Segments with no horizontal length are skipped.
                        If WallProp.LineSegments(iCur_Y_Index).xp(0) <> WallProp.LineSegments(iCur_Y_Index).xp(WallProp.LineSegments(iCur_Y_Index).xp.GetUpperBound(0)) Then

                            For j = 0 To End_x - 1

                                jp = j + 1

                                'calculate all entities
                                Dist = Math.Abs(WallProp.LineSegments(iCur_Y_Index).xp(jp) - WallProp.LineSegments(iCur_Y_Index).xp(j))

                                ' The moment counts only intervals ending at or right of the inner
                                ' edge. Uplift_Load is set only in this branch, and the force test
                                ' below reuses it.
                                If WallProp.LineSegments(iCur_Y_Index).xp(jp) >= X_at_Top_of_Bot_ToePt Then

                                    '' just 1 Meter of it
                                    ha = WallProp.LineSegments(iCur_Y_Index).sy(j, i_LE_Coord) +
                                        WallProp.LineSegments(iCur_Y_Index).up(j, i_LE_Coord)

                                    hb = WallProp.LineSegments(iCur_Y_Index).sy(jp, i_LE_Coord) +
                                        WallProp.LineSegments(iCur_Y_Index).up(jp, i_LE_Coord)

                                    ' Trapezoid area of sy plus up over the interval; no uplift
                                    ' factor is applied in the toe routine.
                                    Uplift_Load = 0.5 * Dist * (ha + hb)

                                    ''Bot of Toe diagram
                                    hAvg = GeometryHelpers.TrapezoidRight_Center(Dist, ha, hb) + WallProp.LineSegments(iCur_Y_Index).xp(j)

                                    ''bot of Toe force is acting on positive x
                                    Uplift_Moment += Uplift_Load * Math.Abs(X_at_Top_of_Bot_ToePt - hAvg)

                                End If

                                ' The force counts only when the interval's end point is at or
                                ' right of the cut-off.
                                If WallProp.LineSegments(iCur_Y_Index).xp(jp) >= xPress_at_WH_Bot_Of_Toe_Force_At_BOTTOM_Of_Toe Then

                                    Uplift_Force += Uplift_Load

                                End If

                            Next

                        End If

                    End If

                Next

                Sum_Force += -Uplift_Force
                ' The toe's base pressure is subtracted from both the force and the moment sums.
                Sum_Moment += -Uplift_Moment

                ' The point loads are read from the same segment found by the search.
                Y_B_Index = Y_T_Index

                ''Add weight and subtract Uplift Force
                End_x = WallProp.LineSegments(Y_B_Index).xp.GetUpperBound(0)

                ' Every point, including the last, carries a concentrated QLy value.
                For j = 0 To End_x

                    ha = WallProp.LineSegments(Y_B_Index).QLy(j, i_LE_Coord)

                    dx_Load = ha

                    ''Top of Toe Forces
                    hAvg = WallProp.LineSegments(Y_B_Index).xp(j)

                    ' The moment arm is measured from the point to the inner edge.
                    Sum_Moment += dx_Load * Math.Abs(X_at_Top_of_Bot_ToePt - hAvg)

                    ' The point force counts only when the point is at or right of the cut-off.
                    If WallProp.LineSegments(Y_B_Index).xp(j) >= xPress_at_WH_Bot_Of_Toe_Force_At_BOTTOM_Of_Toe Then
                        Sum_Force += dx_Load
                    End If

                Next

                ''here we used coefficient of soil
                dx_Load = WallProp.Th * Math.Abs(X_at_Top_of_Bot_ToePt - WallProp.NodeX(0)) * gam_s_is_1_Replace_0_ONLY_for_TOE
                ' The toe self-weight block uses Th times the width from NodeX(0) to the inner
                ' edge, times gam_s. Unlike the heel, no gravity-wall factor is applied. Its
                ' centroid is at half that width.
                Sum_Moment += dx_Load * 0.5 * Math.Abs(X_at_Top_of_Bot_ToePt - WallProp.NodeX(0))

                dx_Load = WallProp.Th * Math.Abs(xPress_at_WH_Bot_Of_Toe_Force_At_BOTTOM_Of_Toe - WallProp.NodeX(0)) * gam_s_is_1_Replace_0_ONLY_for_TOE
                ' The force part of the weight uses the width up to the cut-off.
                Sum_Force += dx_Load

                Sum_Force += Additional_Load
                ' Additional_Load's moment arm is the gap between the inner edge and the cut-off.
                Sum_Moment += Additional_Load * Math.Abs(X_at_Top_of_Bot_ToePt - xPress_at_WH_Bot_Of_Toe_Force_At_BOTTOM_Of_Toe)

                Try

                    ' An anchor counts when it is active for the case, on the same wall, within
                    ' the toe thickness Tt and between the inner edge and the base end.
                    For iAnc = 0 To files_For_Anchors.Count - 1

                        'check wall index
                        If files_For_Anchors(iAnc).IsActive(i_LE_Coord) And files_For_Anchors(iAnc).WallIndex = i_Wall_Case_Index Then

                            ''Check if the anchor is located on the toe
                            If files_For_Anchors(iAnc).Elevation <= WallProp.NodeY(0) + WallProp.Tt = True And files_For_Anchors(iAnc).Elevation >= WallProp.NodeY(0) = True Then

                                ''Bottom of Toe
                                If files_For_Anchors(iAnc).BaseOffset >= X_at_Top_of_Bot_ToePt = True And files_For_Anchors(iAnc).BaseOffset <= WallProp.NodeX(0) + WallProp.BaseWidth = True Then

                                    ' The toe takes the vertical component as positive: axial
                                    ' force divided by spacing, times the sine of the angle.
                                    ha = files_For_Anchors(iAnc).AxialForces(i_LE_Coord) / files_For_Anchors(iAnc).Spacing * Math.Sin(files_For_Anchors(iAnc).Angle * Math.PI / 180.0)

                                    Sum_Force += ha
                                    ' The arm is measured from the inner edge outward to the
                                    ' anchor.
                                    Sum_Moment += ha * (files_For_Anchors(iAnc).BaseOffset - X_at_Top_of_Bot_ToePt)

                                End If

                            End If

                        End If

                    Next

                Catch ex As Exception
                    ' The rethrown exception reaches the outer Catch, which returns False with the
                    ' partial sums.
                    Throw
                End Try

            End If

            ' Reached only when all steps completed, or when the wall has no toe.
            Calc_RT_ToeMV = True

        Catch ex As Exception
            Calc_RT_ToeMV = False
        End Try

        ' The outputs are written on every path except the early Exit Sub paths, which do not
        ' exist here.
        GLDv_Resist = Sum_Moment
        GRDv_Drive = Sum_Force

    End Function


    ''' <summary>
    ''' Calculates the loads of the line loads acting on the wall
    ''' </summary>
    Public Sub Calc_RT_Mlineloads(ByRef i_Load_Group_Index As Integer,
                                   ByRef linLods As List(Of LineLoads.LineLoad),
                                   ByRef wallNvc As WallData,
                                   ByRef cSubSoilCase As WallAnalysis.RetainingWall,
                                   ByRef STG As StageListHelpers.StageSettings,
                                   ByRef xTop_Des As Double,
                                   ByRef y_Offset As Double,
                                   ByRef GRdy As Double, ByRef GLdy As Double,
                                   ByRef GRdx As Double, ByRef GLdx As Double,
                                   ByRef idir As Double,
                                   ByRef GLph As Double, ByRef GRph As Double,
                                   ByRef GRdy_Perm As Double, ByRef GLdy_Perm As Double,
                                   ByRef GRdx_Perm As Double, ByRef GLdx_Perm As Double,
                                   ByRef GLph_Perm As Double, ByRef GRph_Perm As Double,
                                   ByRef PQ_Stages As CountryLookup.ProjectModel)

        ' With no loads, every accumulator is left unchanged.
        If linLods.Count = 0 Then Exit Sub

        ' The factor stays 1.0, so this overload adds line loads unfactored.
        Dim gam_s_is_1_Replace_0_ONLY_for_TOE As Double = 1.0

        Try

            gam_s_is_1_Replace_0_ONLY_for_TOE = 1.0

            ' Loads that are inactive for this load group are skipped.
            For i = 0 To linLods.Count - 1

                If linLods(i).IsActive(i_Load_Group_Index) = True Then

                    ''Dynamic LOADS
                    ''Moment & Force Driving or Resisting
                    If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(linLods(i).Type) = False Then

                        ' Non-permanent loads go to the plain accumulators. Passing a Double
                        ' factor selects the single-factor overload of Calc_RT_MlineLoad.
                        Call Calc_RT_MlineLoad(i_Load_Group_Index, linLods(i),
                                                  wallNvc, cSubSoilCase, STG,
                                                  xTop_Des, y_Offset,
                                                  GRdy, GLdy, GRdx, GLdx, idir,
                                                  GLph, GRph, gam_s_is_1_Replace_0_ONLY_for_TOE, PQ_Stages)

                    Else

                        ' Permanent loads go to the _Perm accumulators through the same routine.
                        Call Calc_RT_MlineLoad(i_Load_Group_Index, linLods(i),
                                                  wallNvc, cSubSoilCase, STG,
                                                  xTop_Des, y_Offset,
                                                  GRdy_Perm, GLdy_Perm, GRdx_Perm, GLdx_Perm, idir,
                                                  GLph_Perm, GRph_Perm, gam_s_is_1_Replace_0_ONLY_for_TOE, PQ_Stages)

                    End If

                End If

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds one line load's vertical and horizontal components to the left (GL) or right (GR)
    ''' totals, scaled by the single factor. The load is counted only where a vertical line at its x
    ''' crosses the wall outline and its height lies within range. Any exception is swallowed, so
    ''' additions already made stay.
    ''' </summary>
    Public Sub Calc_RT_MlineLoad(ByRef i_Load_Group_Index As Integer,
                                  ByRef mLineLd As LineLoads.LineLoad,
                                  ByRef wallNvc As WallData,
                                  ByRef cSubSoilCase As WallAnalysis.RetainingWall,
                                  ByRef STG As StageListHelpers.StageSettings,
                                  ByRef xTop_Des As Double,
                                  ByRef y_Offset As Double,
                                  ByRef GRdy As Double, ByRef GLdy As Double,
                                  ByRef GRdx As Double, ByRef GLdx As Double,
                                  ByRef idir As Double,
                                  ByRef GLph As Double, ByRef GRph As Double,
                                  ByRef gam_s_is_1_Replace_0_ONLY_for_TOE As Double,
                                  ByRef PQ_Stages As CountryLookup.ProjectModel)

        ' Y_at_WallProj is filled by the intersection call with the y values where a vertical line
        ' at the load's x crosses the wall outline.
        Dim Y_at_WallProj() As Double = Nothing

        Try

            If mLineLd.IsActive(i_Load_Group_Index) = False Then Exit Sub

            ' The load is processed only when this call returns True.
            If GeometryHelpers.Inter_ClosedPath_MultiYatX(wallNvc.NodeX, wallNvc.NodeY, Y_at_WallProj, mLineLd.XPosition, True) Then

                ''make sure the Line is within the Top and Bot pts
                If mLineLd.ZPositions(i_Load_Group_Index) < Y_at_WallProj(Y_at_WallProj.GetUpperBound(0)) Then Exit Sub

                ' The load has already been dropped if it lies below the last crossing y. When
                ' Detect_RT_Wall_POS is negative, it is also dropped if it lies above the ground
                ' surface at its x.
                Dim Y_Surface As Double

                ''if wall is not At back Slope
                If Detect_RT_Wall_POS(wallNvc, mLineLd.XPosition, mLineLd.ZPositions(i_Load_Group_Index)) < 0 Then

                    ''make sure the Line is within the Top and Bot pts
                    Y_Surface = SurfaceCalculations.Y_Surface(i_Load_Group_Index, mLineLd.XPosition, STG, cSubSoilCase, wallNvc, PQ_Stages)

                    ' A load above the ground surface is not applied.
                    If mLineLd.ZPositions(i_Load_Group_Index) > Y_Surface Then Exit Sub

                End If

                Dim ha As Double
                Dim hb As Double

                ''Moment & Force Driving or Resisting
                ha = (xTop_Des - mLineLd.XPosition) * mLineLd.PzLoads(i_Load_Group_Index) * gam_s_is_1_Replace_0_ONLY_for_TOE * -idir

                ' The moment is (xTop_Des − x) × Pz × factor × −idir, and its sign picks the side.
                ' For example, xTop_Des 5, x 3, Pz 10 and idir 1 give −20, which adds 20 to GRdy.
                ' With idir −1, the 20 goes to GLdy.
                If ha >= 0.0 Then
                    GLdy = GLdy + Math.Abs(ha)
                Else
                    GRdy = GRdy + Math.Abs(ha)
                End If

                ''Force Driving or Resisting
                GLph = GLph + Math.Max(mLineLd.PzLoads(i_Load_Group_Index) * gam_s_is_1_Replace_0_ONLY_for_TOE, 0.0)
                ' Downward-positive Pz is added to GLph, and the magnitude of a negative Pz to
                ' GRph. For example, Pz −8 adds 0 to GLph and 8 to GRph.
                GRph = GRph + Math.Abs(Math.Min(mLineLd.PzLoads(i_Load_Group_Index) * gam_s_is_1_Replace_0_ONLY_for_TOE, 0.0))

                ''Moment & Force Driving or Resisting
                hb = Math.Abs(Math.Max(idir * mLineLd.PxLoads(i_Load_Group_Index) * gam_s_is_1_Replace_0_ONLY_for_TOE, 0.0))
                ' The part of idir × Px pointing toward the left adds to GLdx. Its moment uses the
                ' lever arm Z − y_Offset. For example, Px 4, idir 1, Z 2 and y_Offset −1 give GLdx
                ' +4 and GLdy +12.
                GLdx = GLdx + hb
                GLdy = GLdy + hb * (mLineLd.ZPositions(i_Load_Group_Index) - y_Offset)

                ' The opposite horizontal direction goes to the right-side totals with the same
                ' lever arm.
                hb = Math.Abs(Math.Max(-idir * mLineLd.PxLoads(i_Load_Group_Index) * gam_s_is_1_Replace_0_ONLY_for_TOE, 0.0))
                GRdx = GRdx + hb
                GRdy = GRdy + hb * (mLineLd.ZPositions(i_Load_Group_Index) - y_Offset)

            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Same permanent and non-permanent split as the overload above. Each load is passed with the
    ''' executing soil code case and the uplift switch, which selects the factored
    ''' Calc_RT_MlineLoad.
    ''' </summary>
    Public Sub Calc_RT_Mlineloads(ByRef i_Load_Group_Index As Integer,
                                 ByRef linLods As List(Of LineLoads.LineLoad),
                                 ByRef wallNvc As WallData,
                                 ByRef cSubSoilCase As WallAnalysis.RetainingWall,
                                 ByRef STG As StageListHelpers.StageSettings,
                                 ByRef xTop_Des As Double,
                                 ByRef y_Offset As Double,
                                 ByRef GRdy As Double, ByRef GLdy As Double,
                                 ByRef GRdx As Double, ByRef GLdx As Double,
                                 ByRef idir As Double,
                                 ByRef GLph As Double, ByRef GRph As Double,
                                 ByRef GRdy_Perm As Double, ByRef GLdy_Perm As Double,
                                 ByRef GRdx_Perm As Double, ByRef GLdx_Perm As Double,
                                 ByRef GLph_Perm As Double, ByRef GRph_Perm As Double,
                                 ByRef ExcutingCase As SoilCodeDefaults.SoilCodeCase,
                                 ByRef AllowUpliftinMasonry As Boolean,
                                 ByRef PQ_Stages As CountryLookup.ProjectModel)

        ' With an empty list, every accumulator is left unchanged.
        If linLods.Count = 0 Then Exit Sub

        Try

            For i = 0 To linLods.Count - 1

                ' Only loads active in the current load group are processed.
                If linLods(i).IsActive(i_Load_Group_Index) = True Then

                    ''Dynamic LOADS
                    ''Moment & Force Driving or Resisting
                    If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(linLods(i).Type) = False Then

                        ' Non-permanent loads add into the plain accumulators.
                        Call Calc_RT_MlineLoad(i_Load_Group_Index, linLods(i),
                                                  wallNvc, cSubSoilCase, STG,
                                                  xTop_Des, y_Offset,
                                                  GRdy, GLdy, GRdx, GLdx, idir,
                                                  GLph, GRph, ExcutingCase, AllowUpliftinMasonry, PQ_Stages)

                    Else

                        ' Permanent loads add into the _Perm accumulators.
                        Call Calc_RT_MlineLoad(i_Load_Group_Index, linLods(i),
                                                  wallNvc, cSubSoilCase, STG,
                                                  xTop_Des, y_Offset,
                                                  GRdy_Perm, GLdy_Perm, GRdx_Perm, GLdx_Perm, idir,
                                                  GLph_Perm, GRph_Perm, ExcutingCase, AllowUpliftinMasonry, PQ_Stages)

                    End If

                End If

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Factored version of the single-load routine. The range checks and sign rules match the
    ''' single-factor version, but each contribution is multiplied by a resisting or driving factor
    ''' for the load type and case.
    ''' </summary>
    Public Sub Calc_RT_MlineLoad(ByRef i_Load_Group_Index As Integer,
                                  ByRef mLineLd As LineLoads.LineLoad,
                                  ByRef wallNvc As WallData,
                                  ByRef cSubSoilCase As WallAnalysis.RetainingWall,
                                  ByRef STG As StageListHelpers.StageSettings,
                                  ByRef xTop_Des As Double,
                                  ByRef y_Offset As Double,
                                  ByRef GRdy As Double, ByRef GLdy As Double,
                                  ByRef GRdx As Double, ByRef GLdx As Double,
                                  ByRef idir As Double,
                                  ByRef GLph As Double, ByRef GRph As Double,
                                  ByRef ExcutingCase As SoilCodeDefaults.SoilCodeCase,
                                  ByRef AllowUplift As Boolean,
                                  ByRef PQ_Stages As CountryLookup.ProjectModel)

        Dim Y_at_WallProj() As Double = Nothing

        Dim Y_Surface As Double
        Dim ha As Double
        Dim hb As Double
        Dim Resis_Factor As Double
        ' Both factors start at 0, so the values used below are those left by
        ' SetSoilCaseLoadFactors.
        Dim Driving_Factor As Double

        Try

            If mLineLd.IsActive(i_Load_Group_Index) = False Then Exit Sub

            If GeometryHelpers.Inter_ClosedPath_MultiYatX(wallNvc.NodeX, wallNvc.NodeY, Y_at_WallProj, mLineLd.XPosition, True) Then

                ' The factors are fetched before the range checks, so they are looked up even for
                ' loads that are later dropped.
                Call SoilCodeDefaults.SetSoilCaseLoadFactors(mLineLd.Type, ExcutingCase, Resis_Factor,
                                                Driving_Factor, False, False)

                ''make sure the Line is within the Top and Bot pts
                If mLineLd.ZPositions(i_Load_Group_Index) < Y_at_WallProj(Y_at_WallProj.GetUpperBound(0)) Then Exit Sub

                ''if wall is not At back Slope
                If Detect_RT_Wall_POS(wallNvc, mLineLd.XPosition, mLineLd.ZPositions(i_Load_Group_Index)) < 0 Then

                    ' The surface check runs only when Detect_RT_Wall_POS reports a negative
                    ' position.
                    Y_Surface = SurfaceCalculations.Y_Surface(i_Load_Group_Index, mLineLd.XPosition, STG, cSubSoilCase, wallNvc, PQ_Stages)

                    ''make sure the Line is within the Top and Bot pts
                    If mLineLd.ZPositions(i_Load_Group_Index) > Y_Surface Then Exit Sub

                End If

                ''Moment & Force Driving or Resisting
                ha = (xTop_Des - mLineLd.XPosition) * mLineLd.PzLoads(i_Load_Group_Index) * -idir

                ' A positive moment is scaled by the driving factor and a negative one by the
                ' resisting factor. For example, ha = 20 with Driving_Factor 1.5 adds 30 to GLdy.
                If ha >= 0.0 Then

                    GLdy = GLdy + Math.Abs(ha) * Driving_Factor

                Else

                    GRdy = GRdy + Math.Abs(ha) * Resis_Factor

                End If

                ''Force Driving or Resisting
                If AllowUplift = True Then
                    ''where factor of load is different for Resisting and Driving force
                    GLph = GLph + Math.Max(mLineLd.PzLoads(i_Load_Group_Index) * Driving_Factor, 0.0)
                    ' When uplift is allowed, positive Pz takes the driving factor and negative Pz
                    ' the resisting factor. For example, Pz 10 with Driving 1.35 adds 13.5 to
                    ' GLph.
                    GRph = GRph + Math.Abs(Math.Min(mLineLd.PzLoads(i_Load_Group_Index) * Resis_Factor, 0.0))

                Else
                    ' Without uplift, the factors swap. For example, Pz 10 with Resis 0.9 adds 9
                    ' to GLph.
                    GLph = GLph + Math.Max(mLineLd.PzLoads(i_Load_Group_Index) * Resis_Factor, 0.0)
                    GRph = GRph + Math.Abs(Math.Min(mLineLd.PzLoads(i_Load_Group_Index) * Driving_Factor, 0.0))

                End If

                ''Moment & Force Driving or Resisting
                hb = Math.Abs(Math.Max(idir * mLineLd.PxLoads(i_Load_Group_Index) * Driving_Factor, 0.0))
                ' A horizontal push toward the left is scaled by the driving factor. It adds a
                ' moment with the lever arm Z − y_Offset.
                GLdx = GLdx + hb
                GLdy = GLdy + hb * (mLineLd.ZPositions(i_Load_Group_Index) - y_Offset)

                ' A push toward the right is scaled by the resisting factor.
                hb = Math.Abs(Math.Max(-idir * mLineLd.PxLoads(i_Load_Group_Index) * Resis_Factor, 0.0))
                GRdx = GRdx + hb
                GRdy = GRdy + hb * (mLineLd.ZPositions(i_Load_Group_Index) - y_Offset)

            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Applies the surcharge pressures of the footings on the wall
    ''' </summary>
    Public Sub Calc_RT_WallFootingsSur(ByRef CASEID As Integer, ByRef WallPh As WallData,
                                       ByRef FootingCol As List(Of FootingModule.Footing),
                                       ByRef SoilSubCase As WallAnalysis.WallSolver,
                                       ByRef RES_X As Double,
                                       ByRef RES_Y As Double,
                                       ByRef STG As StageListHelpers.StageSettings,
                                       ByRef WTs As FlowBoundaryHelpers.AnalysisOptions,
                                       ByRef RaiseEx As BoringHelpers.Boring,
                                       ByRef CUR_SubSoilCase As Integer,
                                       ByRef SUBS As List(Of EarthPressure.SoilLayer2),
                                       ByRef SLD_Print As SummaryTableBuilder.DesignSection,
                                       ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet,
                                       ByRef cSubSoilCase As WallAnalysis.RetainingWall,
                                       ByRef PQ_Stages As CountryLookup.ProjectModel)

        ' With no footings, the segments' qy and qx are left unchanged.
        If FootingCol.Count = 0 Then Exit Sub

        ' Half the wall height serves as both the upper and lower half-band around RES.y. For
        ' example, WallHeight 6 gives 3 on each side.
        Dim GammaDlt_S As Double = WallPh.WallHeight * 0.5

        Dim hh As Double = GammaDlt_S

        Try
            For iFooting = 0 To FootingCol.Count - 1

                ' Only footings active in CASEID are applied. The y passed on is
                ' SoilSubCase.RES.y, and an exception stops the remaining footings.
                If FootingCol(iFooting).IsActive(CASEID) Then Call Calc_RT_Wall_FootingSur(CASEID, WallPh, FootingCol(iFooting), SoilSubCase, RES_X, SoilSubCase.RES.y, STG, CUR_SubSoilCase, SLD_Print, SoilCodes, GammaDlt_S, hh, cSubSoilCase, PQ_Stages)

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Applies the surcharge pressures of the buildings' footings on the wall, each footing as
    ''' Calc_RT_WallFootingsSur applies the project's footings.
    ''' </summary>
    Public Sub Calc_RT_Wall_BuildingsSur(ByRef CASEID As Integer, ByRef Buildings As List(Of BuildingModel.Building),
                                         ByRef WallPh As WallData,
                                         ByRef SoilSubCase As WallAnalysis.WallSolver,
                                         ByRef RES_X As Double,
                                         ByRef RES_Y As Double,
                                         ByRef STG As StageListHelpers.StageSettings,
                                         ByRef WTs As FlowBoundaryHelpers.AnalysisOptions,
                                         ByRef RaiseEx As BoringHelpers.Boring,
                                         ByRef CUR_SubSoilCase As Integer,
                                         ByRef SUBS As List(Of EarthPressure.SoilLayer2),
                                         ByRef SLD_Print As SummaryTableBuilder.DesignSection,
                                         ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet,
                                         ByRef cSubSoilCase As WallAnalysis.RetainingWall,
                                         ByRef PQ_Stages As CountryLookup.ProjectModel)
        ' With no building list, nothing is applied.
        If Buildings Is Nothing Then Exit Sub
        For Each B As BuildingModel.Building In Buildings
            ' Buildings without a footing array are skipped.
            If B.Foot Is Nothing Then Continue For
            Dim FootingCol As New List(Of FootingModule.Footing)
            For Each F As FootingModule.Footing In B.Foot
                ' Null footing entries are dropped before the list is handed on.
                If F IsNot Nothing Then FootingCol.Add(F)
            Next
            ' Each building's footings are applied in a separate call. A building whose list ends
            ' up empty makes that call exit at once.
            Calc_RT_WallFootingsSur(CASEID, WallPh, FootingCol, SoilSubCase, RES_X, RES_Y, STG, WTs, RaiseEx, CUR_SubSoilCase, SUBS, SLD_Print, SoilCodes, cSubSoilCase, PQ_Stages)
        Next
    End Sub

    ''' <summary>
    ''' Spreads one footing's surcharge over the wall's line segments for case CASEID. For each
    ''' interval of a non-vertical segment, the slice load from P_FootingWithinSlice is scaled by
    ''' F_LP, divided by a height and by the interval width, and added into qy. A second pass visits
    ''' points of non-horizontal segments below the ground surface on one side of the footing.
    ''' </summary>
    Public Sub Calc_RT_Wall_FootingSur(ByRef CASEID As Integer, ByRef WallPH As WallData, ByRef Fting As FootingModule.Footing,
                                        ByRef SoilSubCase As WallAnalysis.WallSolver,
                                        ByRef RES_X As Double, ByRef RES_Y As Double,
                                        ByRef STG As StageListHelpers.StageSettings,
                                        ByRef CUR_SubSoilCase As Integer,
                                        ByRef SLD_Print As SummaryTableBuilder.DesignSection,
                                        ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet,
                                        ByVal Gamma_H_plush As Double, ByVal Gamma_H_minus As Double,
                                        ByRef cSubSoilCase As WallAnalysis.RetainingWall,
                                        ByRef PQ_Stages As CountryLookup.ProjectModel)

        Dim RES_qx_Side As Double
        Dim Theta_Angle_Of_Soil As Double = SLD_Print.AngleFromY * Math.PI / 180.0

        ''using conservative approach
        Dim yTop As Double = SoilSubCase.RES.y - Gamma_H_minus
        ' These initial bounds are replaced for each interval inside the loop.
        Dim yBot As Double = SoilSubCase.RES.y + Gamma_H_plush

        Dim i_End_x As Integer
        Dim ParAxis_iP As Integer
        Dim iAtEL As Integer

        Dim Percent_Factor_For_OneSide_of_Load As Double

        Dim dx_OnePressureOf_Footing As Double

        Dim K0y_upp_xpH1 As Double

        Try

            ' F_LP from case 0 scales every slice load of this footing.
            Percent_Factor_For_OneSide_of_Load = SoilCodes.Cases(0).F_LP

            ''check that does it reach to top or not
            If Fting.CenterX < SoilSubCase.RES.x = False And Fting.CenterX > SoilSubCase.RES.x + WallPH.Ts = False And Fting.BaseElevation = SoilSubCase.RES.Top Then Exit Sub

            ''Calc pressures corresponding to surcharge Footing
            If Fting.IsActive(CASEID) Then

                ' i_End_x is the last segment index.
                i_End_x = WallPH.LineSegments.GetUpperBound(0)

                Dim dx As Double

                ' Projected footing width: BaseWidthX·sinθ + BaseWidthY·cosθ. For example,
                ' BaseWidthX 2, BaseWidthY 1 and θ 30° give 1 + 0.866 = 1.866.
                dx = Fting.BaseWidthX * Math.Sin(Fting.THETA * Math.PI / 180.0) + Fting.BaseWidthY * Math.Cos(Fting.THETA * Math.PI / 180.0)

                For i = 0 To i_End_x

                    ' The inner Try confines a failure to the current segment, and the loop moves
                    ' on to the next.
                    Try

                        ''Check if the element is above the y0
                        If WallPH.LineSegments(i).xp Is Nothing = False Then

                            If WallPH.LineSegments(i).IsAtBot Is Nothing = False Then

                                ' Segments marked bottom or key for this case receive no footing
                                ' surcharge.
                                If WallPH.LineSegments(i).IsAtBot(CASEID) = False And WallPH.LineSegments(i).IsKey(CASEID) = False Then

                                    ParAxis_iP = WallPH.LineSegments(i).xp.GetUpperBound(0)

                                    ' Segments whose first and last x match have no width to
                                    ' spread a load over.
                                    If WallPH.LineSegments(i).xp(0) <> WallPH.LineSegments(i).xp(ParAxis_iP) Then

                                        ' Fting_qy starts at zero for each segment. It holds only
                                        ' this footing's values until they are added to qy.
                                        Dim Fting_qy(ParAxis_iP) As Double

                                        For j = 0 To ParAxis_iP - 1

                                            Dim dx_1_Load As Double = 0.0
                                            Dim RES_qx_1_2 As Double = 0.0

                                            Dim xPH1 As Double
                                            Dim yPH1 As Double
                                            Dim xPH2 As Double
                                            Dim yPH2 As Double

                                            ''check if footing reach to Ground Surface level
                                            xPH1 = WallPH.LineSegments(i).xp(j)
                                            ' The interval end points come from the segment's xp
                                            ' and yp.
                                            yPH1 = WallPH.LineSegments(i).yp(j)

                                            xPH2 = WallPH.LineSegments(i).xp(j + 1)
                                            yPH2 = WallPH.LineSegments(i).yp(j + 1)

                                            ''Y_surface at points 1 and 2
                                            Call SurfaceCalculations.Y_Surface(CASEID, xPH1, STG, cSubSoilCase, PQ_Stages, False)
                                            Call SurfaceCalculations.Y_Surface(CASEID, xPH2, STG, cSubSoilCase, PQ_Stages, False)

                                            '' just 1 Meter of it
                                            yTop = SoilSubCase.RES.y - (dx + Fting.BaseElevation - yPH1) * 0.5
                                            ' The band is centred on RES.y with half of dx +
                                            ' BaseElevation − yPH1 on each side. For example, dx
                                            ' 1.866, BaseElevation 10 and yPH1 9 give ±1.433.
                                            yBot = SoilSubCase.RES.y + (dx + Fting.BaseElevation - yPH1) * 0.5

                                            ' FhDX is the full band height, used below to turn the
                                            ' slice load into a pressure.
                                            Dim FhDX As Double = Math.Abs(dx + Fting.BaseElevation - yPH1)

                                            Dim RES_qx_1 As Double = 0.0

                                            '' this is the line load per 1 meter
                                            RES_qx_1 = Percent_Factor_For_OneSide_of_Load * FootingModule.P_FootingWithinSlice(Fting, CASEID, yTop, yBot,
                                                                                   xPH1, xPH2, SLD_Print,
                                                                                   yPH1, yPH2, PQ_Stages)

                                            ' Division happens only for a positive height, so a
                                            ' zero band leaves the slice load undivided.
                                            If FhDX > 0.0 Then
                                                RES_qx_1 = RES_qx_1 / FhDX
                                            End If

                                            ' A zero load leaves Fting_qy unchanged at j and j+1.
                                            If RES_qx_1 <> 0.0 Then

                                                ' The pressure is divided by the interval width. For
                                                ' example, a slice load of 6 with FhDX 2 gives 3,
                                                ' and over a width of 0.5 it gives 6.
                                                dx_1_Load = RES_qx_1 / Math.Abs(xPH1 - xPH2)
                                                RES_qx_1_2 = RES_qx_1 / Math.Abs(xPH1 - xPH2)

                                                ' Within one footing a point is assigned, and point
                                                ' j+1 is written again by the next interval. Each
                                                ' footing's values are then added to qy.
                                                Fting_qy(j) = dx_1_Load
                                                Fting_qy(j + 1) = RES_qx_1_2

                                            End If

                                        Next

                                        For j = 0 To ParAxis_iP
                                            ' This footing's values are added to the existing qy
                                            ' column of CASEID, so several footings accumulate.
                                            WallPH.LineSegments(i).qy(j, CASEID) += Fting_qy(j)
                                        Next
                                    End If
                                End If

                                ' The second pass uses the same segment filter as the qy pass.
                                If WallPH.LineSegments(i).IsAtBot(CASEID) = False And WallPH.LineSegments(i).IsKey(CASEID) = False Then

                                    ParAxis_iP = WallPH.LineSegments(i).xp.GetUpperBound(0)

                                    ' Only segments whose first and last y differ are visited.
                                    If WallPH.LineSegments(i).yp(0) <> WallPH.LineSegments(i).yp(ParAxis_iP) Then

                                        ' Footings whose base lies below NodeY(0) are excluded
                                        ' from this pass.
                                        If Not Fting.BaseElevation < WallPH.NodeY(0) Then

                                            For j = 0 To ParAxis_iP

                                                Dim xPH1 As Double
                                                Dim yPH1 As Double

                                                ''check if footing reach to Ground Surface level
                                                xPH1 = WallPH.LineSegments(i).xp(j)
                                                yPH1 = WallPH.LineSegments(i).yp(j)

                                                ' The ground surface at the point decides whether
                                                ' the point is buried.
                                                K0y_upp_xpH1 = SurfaceCalculations.Y_Surface(CASEID, xPH1, STG, cSubSoilCase, WallPH, PQ_Stages)

                                                ' Points above the ground surface are skipped.
                                                If Not yPH1 > K0y_upp_xpH1 Then

                                                    ' For xDir 1, only points right of the footing
                                                    ' centre are processed. Otherwise, only points left
                                                    ' of the centre are.
                                                    If WallPH.LineSegments(i).xDir(j) = 1 Then
                                                        If Not Fting.CenterX >= xPH1 Then GoTo LL
                                                        GoTo step_Next_xPH
                                                    End If

                                                    ''this load is out side of wall cross section
                                                    If Fting.CenterX <= xPH1 Then GoTo step_Next_xPH

LL:
                                                    ' The elevation index comes from the point's y and
                                                    ' selects the PressureAu entry.
                                                    iAtEL = WallDesign.Find_iAtEL(SoilSubCase, yPH1)

                                                    dx_OnePressureOf_Footing = SoilSubCase.PressureAu(iAtEL)

                                                    WallPH.LineSegments(i).qx(j, CASEID) += RES_qx_Side

                                                End If

' Every skipped or processed point continues with the next j from here.
step_Next_xPH:
                                            Next
                                        End If
                                    End If
                                End If

                            End If
                        End If

                    Catch ex As Exception

                    End Try

                Next

            End If

        Catch ex As Exception

        End Try

    End Sub

End Module
