Partial Module FlowBoundaryHelpers

#Region "WaterFlow (2-D Finite Difference analysis)"

    ''' <summary>
    ''' Returns the water force per unit length on a zone between two elevations and writes the
    ''' elevation of its resultant into Y_coord_at_water_pressure_resultant. The pressure ordinate
    ''' is (YTOPOFWATER − y)·gamw. The part of the zone with y at or above YSURFACE, up to
    ''' YTOPOFWATER, uses that closed form. The part below YSURFACE, or all of it when YSURFACE
    ''' exceeds YTOPOFWATER, is integrated by Water_LineF_and_F_Elevation. Ybelow is passed to the
    ''' helpers as the horizontal position of the vertical line.
    ''' </summary>
    Public Function Water_between_two_points(ByRef designSection As SummaryTableBuilder.DesignSection,
                                             ByRef BelowDL As Integer,
                                             ByRef Ybelow As Double,
                                             ByVal Y_at_TOP_of_zone As Double,
                                             ByVal Y_at_BOTTOM_of_zone As Double, ByRef Y_coord_at_water_pressure_resultant As Double) As Double
        'Returns TOTAL force per unit wall length
        Dim FORCE_PER_L, YTOPOFWATER, YSURFACE As Double
        Dim FtopF As Double
        Dim FbotF As Double
        Dim FtotalArea As Double
        Dim FtopArea As Double
        Dim FbotArea As Double
        Dim FbotY, FtopY As Double
        Dim Lines As Integer = BinaryResources.GetInt(1)
        ' Both reference elevations are fetched once and shared by every branch below; YTOPOFWATER
        ' sets where the pressure ordinate is zero.
        YSURFACE = SurfaceCalculations.Y_SurfaceGeneral(BelowDL, Ybelow, designSection)
        YTOPOFWATER = Water_EL(BelowDL, Ybelow, designSection, Lines)

        'get the water unit weight to calc the stress
        Dim gamw As Double = designSection.Water.Height * designSection.ProjectInfo.Gap

        ' After the swap Y_at_BOTTOM_of_zone holds the larger value, so every branch can assume
        ' top ≤ bottom. Both are ByVal, so the caller's values stay unchanged.
        If Y_at_BOTTOM_of_zone < Y_at_TOP_of_zone Then
            Dim swap As Double
            swap = Y_at_BOTTOM_of_zone
            Y_at_BOTTOM_of_zone = Y_at_TOP_of_zone
            Y_at_TOP_of_zone = swap
        End If

        'MAIN ROUTINE - we have tried to organize by either having the water surface above the zone, below the zone, or inside the zone
        If Not Y_at_TOP_of_zone > YTOPOFWATER Then
            ' If Y_at_TOP_of_zone exceeds YTOPOFWATER, the outer If is skipped and nothing is
            ' assigned to the function name. The function then returns 0, the Double default, and
            ' the resultant coordinate keeps whatever the caller passed. In this branch
            ' YTOPOFWATER lies strictly inside the zone, so only the span from the top to
            ' YTOPOFWATER is loaded.
            If Y_at_BOTTOM_of_zone > YTOPOFWATER Then
                ' The loaded span lies wholly at or above YSURFACE, so one linear shape applies:
                ' zero at YTOPOFWATER and FtotalArea at the top.
                If Y_at_TOP_of_zone >= YSURFACE Then
                    FtotalArea = (YTOPOFWATER - Y_at_TOP_of_zone) * gamw
                    ' The resultant sits from the top by the loaded span divided by
                    ' BinaryResources.GetDouble(43).
                    Y_coord_at_water_pressure_resultant = Y_at_TOP_of_zone + (YTOPOFWATER - Y_at_TOP_of_zone) / BinaryResources.GetDouble(43)
                    FORCE_PER_L = FtotalArea * (YTOPOFWATER - Y_at_TOP_of_zone) / BinaryResources.GetDouble(11)
                ElseIf YSURFACE > YTOPOFWATER Then
                    ' YSURFACE is past the water elevation, so the whole span from the top to
                    ' YTOPOFWATER is integrated numerically. The helper also writes the resultant.
                    FORCE_PER_L = Water_LineF_and_F_Elevation(BelowDL, Ybelow, Y_at_TOP_of_zone, YTOPOFWATER, BinaryResources.GetDouble(16),
                                                              designSection, designSection.ProjectInfo, Y_coord_at_water_pressure_resultant)
                Else
                    ' YSURFACE falls between the top and YTOPOFWATER, so the span is split at
                    ' YSURFACE. This piece uses the closed form from YSURFACE to YTOPOFWATER.
                    FbotF = (YTOPOFWATER - YSURFACE) * gamw * (YTOPOFWATER - YSURFACE) / BinaryResources.GetDouble(11)
                    FbotY = YSURFACE + (YTOPOFWATER - YSURFACE) / BinaryResources.GetDouble(43)
                    ' The remaining piece, from the top to YSURFACE, is integrated, and its
                    ' resultant goes into FtopY.
                    FtopF = Water_LineF_and_F_Elevation(BelowDL, Ybelow, Y_at_TOP_of_zone, YSURFACE, BinaryResources.GetDouble(16),
                                                        designSection, designSection.ProjectInfo, FtopY)
                    ' The combined resultant is the force-weighted average of the two pieces. For
                    ' example, FbotF = 10 at FbotY = 4 and FtopF = 30 at FtopY = 2 give (40 + 60)
                    ' / 40 = 2.5. When the sum equals the GetDouble(8) constant, force and
                    ' resultant are both set to that constant instead.
                    If FbotF + FtopF <> BinaryResources.GetDouble(8) Then
                        Y_coord_at_water_pressure_resultant = (FbotY * FbotF + FtopY * FtopF) / (FbotF + FtopF)
                        FORCE_PER_L = FbotF + FtopF
                    Else
                        FORCE_PER_L = BinaryResources.GetDouble(8)
                        Y_coord_at_water_pressure_resultant = BinaryResources.GetDouble(8)
                    End If
                End If
            Else
                ' Y_at_BOTTOM_of_zone ≤ YTOPOFWATER here, so the whole zone is loaded.
                If Y_at_TOP_of_zone >= YSURFACE Then
                    'whole zone below water (both top and bottom below the water) - use trapezoid
                    FbotF = (YTOPOFWATER - Y_at_BOTTOM_of_zone) * gamw
                    ' Example: YTOPOFWATER = 10, top = 2, bottom = 6, gamw = 10 give FtopF = 80
                    ' and FbotF = 40. The force is then 120 × 4 divided by
                    ' BinaryResources.GetDouble(11).
                    FtopF = (YTOPOFWATER - Y_at_TOP_of_zone) * gamw
                    FORCE_PER_L = (FbotF + FtopF) * (Y_at_BOTTOM_of_zone - Y_at_TOP_of_zone) / BinaryResources.GetDouble(11)
                    ' Ybelow is passed as the x of both ends. The helper writes the centroid
                    ' elevation of the two ordinates into its last argument.
                    GeometryHelpers.Find_Centroid_TrapezoidVals(Ybelow, Y_at_BOTTOM_of_zone, Ybelow, FbotF, Y_at_TOP_of_zone, FtopF,
                                                                Ybelow, Y_coord_at_water_pressure_resultant)
                ElseIf YSURFACE > YTOPOFWATER Then
                    ' YSURFACE lies past the water elevation, so the whole zone from top to bottom
                    ' is integrated.
                    FORCE_PER_L = Water_LineF_and_F_Elevation(BelowDL, Ybelow, Y_at_TOP_of_zone, Y_at_BOTTOM_of_zone, BinaryResources.GetDouble(16),
                                                              designSection, designSection.ProjectInfo, Y_coord_at_water_pressure_resultant)
                Else
                    ' The zone is split at YSURFACE. The closed-form piece runs from YSURFACE to
                    ' the bottom, with its ordinates taken at those two elevations.
                    FbotArea = (YTOPOFWATER - Y_at_BOTTOM_of_zone) * gamw
                    FtopArea = (YTOPOFWATER - YSURFACE) * gamw
                    FbotF = (FbotArea + FtopArea) * (Y_at_BOTTOM_of_zone - YSURFACE) / BinaryResources.GetDouble(11)
                    GeometryHelpers.Find_Centroid_TrapezoidVals(Ybelow, Y_at_BOTTOM_of_zone, Ybelow, FbotArea, YSURFACE, FtopArea,
                                                                Ybelow, FbotY)
                    ' The piece from the top to YSURFACE is integrated, and its resultant goes
                    ' into FtopY.
                    FtopF = Water_LineF_and_F_Elevation(BelowDL, Ybelow, Y_at_TOP_of_zone, YSURFACE, BinaryResources.GetDouble(16),
                                                        designSection, designSection.ProjectInfo, FtopY)
                    ' This is the same force-weighted combination and constant fallback as in the
                    ' split case above.
                    If FbotF + FtopF <> BinaryResources.GetDouble(8) Then
                        Y_coord_at_water_pressure_resultant = (FbotY * FbotF + FtopY * FtopF) / (FbotF + FtopF)
                        FORCE_PER_L = FbotF + FtopF
                    Else
                        FORCE_PER_L = BinaryResources.GetDouble(8)
                        Y_coord_at_water_pressure_resultant = BinaryResources.GetDouble(8)
                    End If
                End If
            End If
            ' The result is assigned only inside the outer If, which is why a zone starting past
            ' YTOPOFWATER returns 0.
            Water_between_two_points = FORCE_PER_L
        End If
    End Function

    ''' <summary>
    ''' Integrates pressure from Water_UatXYZ along the straight segment from (Xbelow, Ybelow) to
    ''' (Xabove, Yabove) in N equal steps and returns the sum. The resultant is placed from a
    ''' trapezoid built only from the pressures at the first and last samples.
    ''' </summary>
    Public Function Water_LineF_and_F_Elevation(ByVal BelowDL As Integer,
                                                ByRef Options As AnalysisOptions,
                                                ByRef Stage As StageListHelpers.StageSettings,
                                                ByVal Xbelow As Double, ByVal Ybelow As Double,
                                                ByVal Xabove As Double, ByVal Yabove As Double,
                                                ByVal StepLength As Double,
                                                ByRef UnitSystem As Integer,
                                                ByRef tempProject As ProjectInfoHelper.ProjectInfo2,
                                                ByRef designSection As SummaryTableBuilder.DesignSection,
                                                ByRef Y_coord_at_water_pressure_resultant As Double) As Double
        'This module Finds the Resultant and it's coordinate for a segment.
        'It is called from the Water_between_two_points function.
        Dim i As Integer
        Dim N As Integer
        ' This is the segment length, with BinaryResources.GetDouble(11) as the exponent on each
        ' difference.
        Dim Distance As Double = Math.Sqrt((Xbelow - Xabove) ^ BinaryResources.GetDouble(11) + (Ybelow - Yabove) ^ BinaryResources.GetDouble(11))
        Dim deltaz As Double
        Dim term1 As Double
        Dim term2 As Double
        Dim x As Double
        Dim y As Double
        Dim Sum As Double
        Dim WaterpressurePT1 As Double
        Dim WaterpressurePT2 As Double
        Dim SimpsonMULTIPLIER As Double
        Dim slope As Double

        ' Any exception in the block makes the function return GetDouble(8) and leaves the
        ' resultant untouched. One example is CInt overflowing when StepLength is zero and the
        ' quotient is infinite or NaN.
        Try
            ' CInt rounds the step count, using banker's rounding on .5. deltaz then spreads
            ' Distance evenly over those N steps.
            N = CInt(Distance / StepLength + BinaryResources.GetDouble(9))
            deltaz = Distance / N
            Dim WaterpressurePTFIRST As Double
            Dim WaterpressurePTBOT As Double

            x = Xbelow
            y = Ybelow
            ' The first sample is taken at the start point. Stage fills two argument slots, and
            ' the third coordinate is the GetDouble(8) constant.
            WaterpressurePT1 = Water_UatXYZ(BelowDL, Options, Stage, Stage, x, y, BinaryResources.GetDouble(8), UnitSystem, tempProject, designSection)
            WaterpressurePTFIRST = WaterpressurePT1
            'SO GET INTEGRAL STRESSES
            If Xbelow = Xabove And If(Ybelow = Yabove, 1, 0) = BinaryResources.GetInt(1) Then
                ' In this branch x stays at Xbelow and only y moves. deltaz takes the sign of
                ' Yabove − Ybelow, so stepping heads toward Yabove from either side.
                SimpsonMULTIPLIER = Yabove - Ybelow
                term1 = x
                deltaz = deltaz * (Yabove - Ybelow) / Math.Abs(Yabove - Ybelow)
                ' Each pass samples the next point, adds one slice, then shifts PT2 into PT1, so
                ' every point's pressure is computed only once.
                For i = BinaryResources.GetInt(0) To N Step BinaryResources.GetInt(0)
                    term2 = y + deltaz
                    WaterpressurePT2 = Water_UatXYZ(BelowDL, Options, Stage, Stage, term1, term2, BinaryResources.GetDouble(8), UnitSystem,
                                                    tempProject, designSection)
                    ' A slice adds its two end pressures times |deltaz|, divided by GetDouble(11).
                    ' The absolute value keeps each slice positive whichever way y was stepped.
                    Sum = Sum + (WaterpressurePT2 + WaterpressurePT1) * Math.Abs(deltaz) / BinaryResources.GetDouble(11)

                    y = term2
                    WaterpressurePT1 = WaterpressurePT2
                Next
            ElseIf Ybelow = Yabove And If(Xbelow = Xabove, 1, 0) = BinaryResources.GetInt(1) Then
                ' In this branch y stays fixed and x advances by (Xabove − Xbelow)/N, a signed
                ' step. The slice width still uses deltaz, which is the positive Distance/N.
                SimpsonMULTIPLIER = Xabove - Xbelow
                term2 = y
                For i = BinaryResources.GetInt(0) To N Step BinaryResources.GetInt(0)
                    term1 = x + SimpsonMULTIPLIER / N
                    WaterpressurePT2 = Water_UatXYZ(BelowDL, Options, Stage, Stage, term1, term2, BinaryResources.GetDouble(8), UnitSystem,
                                                    tempProject, designSection)
                    Sum = Sum + (WaterpressurePT2 + WaterpressurePT1) * deltaz / BinaryResources.GetDouble(11)
                    x = term1
                    WaterpressurePT1 = WaterpressurePT2
                Next
            ElseIf (If(Xbelow = Xabove, 1, 0) = BinaryResources.GetInt(1)) And (If(Ybelow = Yabove, 1, 0) = BinaryResources.GetInt(1)) Then
                ' In this branch both coordinates move. x is recomputed from i on each pass, so no
                ' rounding drift builds up, and y follows the line through the start point with
                ' this slope.
                slope = (Yabove - Ybelow) / (Xabove - Xbelow)
                SimpsonMULTIPLIER = Xabove - Xbelow
                For i = BinaryResources.GetInt(0) To N Step BinaryResources.GetInt(0)
                    term1 = Xbelow + i * SimpsonMULTIPLIER / N
                    term2 = Ybelow + slope * (term1 - Xbelow)
                    WaterpressurePT2 = Water_UatXYZ(BelowDL, Options, Stage, Stage, term1, term2, BinaryResources.GetDouble(8), UnitSystem,
                                                    tempProject, designSection)
                    Sum = Sum + (WaterpressurePT2 + WaterpressurePT1) * deltaz / BinaryResources.GetDouble(11)
                    x = term1
                    y = term2
                    WaterpressurePT1 = WaterpressurePT2
                Next
            Else
                ' When no branch matches, the sum is the constant, and WaterpressurePT2 keeps its
                ' Double default of 0.
                Sum = BinaryResources.GetDouble(8)
            End If
            ' This is the pressure at the last sampled point, used as the far-end ordinate of the
            ' resultant trapezoid.
            WaterpressurePTBOT = WaterpressurePT2

            ' Only the two end pressures shape this trapezoid, so a non-linear pressure profile
            ' along the segment does not move the resultant.
            GeometryHelpers.Find_Centroid_TrapezoidVals(Xbelow, Ybelow, Xabove, WaterpressurePTFIRST, Yabove, WaterpressurePTBOT, Xbelow,
                                                        Y_coord_at_water_pressure_resultant)
        Catch ex As Exception
            Sum = BinaryResources.GetDouble(8)
        End Try

        Return Sum
    End Function

    ''' <summary>
    ''' This overload builds a vertical segment and forwards it to the full version. It takes the
    ''' options and stage from designSection.Stages(BelowDL) and the unit system from
    ''' designSection.ProjectInfo. designSection.ProjectInfo, not the tempProject argument, is what
    ''' gets forwarded.
    ''' </summary>
    Public Function Water_LineF_and_F_Elevation(ByVal BelowDL As Integer, ByVal Ybelow As Double, ByVal Xbelow As Double, ByVal YAboveGIVEN As Double, ByVal StepLength As Double, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef tempProject As ProjectInfoHelper.ProjectInfo2, ByRef Y_coord_at_water_pressure_resultant As Double) As Double
        ' Argument mapping: Ybelow becomes both X ends, Xbelow becomes the starting Y and
        ' YAboveGIVEN the ending Y. So Water_between_two_points's zone elevations arrive here as
        ' the Y range.
        Return Water_LineF_and_F_Elevation(BelowDL, designSection.Stages(BelowDL).WaterData, designSection.Stages(BelowDL),
                                           Ybelow, Xbelow, Ybelow, YAboveGIVEN, StepLength,
                                           designSection.ProjectInfo.UnitSystem, designSection.ProjectInfo, designSection,
                                           Y_coord_at_water_pressure_resultant)
    End Function

    ''' <summary>
    ''' Fills the stage's water pressures by dispatching on uc_s.WaterData.Mode to one solver. Each
    ''' mode logs to Deep4, when it is not Nothing, and most add a heading to uc_s.MyXML.
    ''' HydraulicGradient_Calculate is then attempted whatever the mode, and a Mode with no matching
    ''' Case goes straight to that step.
    ''' </summary>
    Public Sub Calculate_WaterPressures(ByVal BelowDL As Integer,
                                        ByRef D6 As WallAnalysis.WallSolver,
                                        ByRef uc_s As StageListHelpers.StageSettings,
                                        ByRef d2 As AnalysisOptions,
                                        ByRef tempBoring As BoringHelpers.Boring,
                                        ByRef tempProject As ProjectInfoHelper.ProjectInfo2,
                                        ByRef SurfaceConditions As List(Of EarthPressure.SoilLayer2),
                                        ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet,
                                        ByRef Modifier As SummaryTableBuilder.DesignSection,
                                        ByRef bPAB_Ran As Boolean,
                                        ByRef MyWall As WallAnalysis.RetainingWall,
                                        ByVal LineLoadLocationCorrected As Boolean,
                                        ByRef Deep4 As FileUtilities.LogFile,
                                        ByRef iT As CountryLookup.ProjectModel)
        Dim fA2P_Y1 As BoringHelpers.Boring
        Dim fA2P_Y2 As BoringHelpers.Boring
        Dim fA2P_Y1_TEMP As BoringHelpers.Boring
        Dim Lines As Integer = BinaryResources.GetInt(1)
        Dim Plt As GraphDrawing2.GraphSettings = Modifier.GroundProfile
        Dim PT4 As Double
        ' WaterElevationCenter is reset before any mode runs, so a value left from an earlier call
        ' does not carry over.
        uc_s.WaterElevationCenter = BinaryResources.GetDouble(8)
        Dim UnitSystem As Integer = Modifier.Geometry.UnitSystem
        Dim L_V As Integer = BinaryResources.GetInt(3)
        ' The plot bounds are set to the project extents before Plt is handed to the
        ' finite-difference solvers.
        Plt.Xmax = tempProject.Right
        Plt.Xmin = tempProject.Left
        Plt.Ymax = tempProject.Top
        Plt.Ymin = tempProject.Bottom
        uc_s.cl = BinaryResources.GetDouble(3)
        uc_s.cn = CBool(BinaryResources.GetInt(1))
        Dim llLastPass = uc_s.WaterData.UseLining
        Dim tmp_kT As Integer = uc_s.WaterData.Mode 'get the current Mode
        ' Dispatch is on the Mode minus BinaryResources.GetInt(0).
        Select Case tmp_kT - BinaryResources.GetInt(0)
            Case 0
                Deep4?.WriteMSG("Adding water pressures as atmospheric on the outer radius")
                uc_s.MyXML.Add_SimpleText("Water Pressures (kN/m): " & uc_s.Name)
                ' Hydrostatic water pressures are computed for the stage.
                Call Water_Hydrostatic(BelowDL, D6, uc_s, d2, Modifier, Deep4)
            Case 1
                Deep4?.WriteMSG("Determining water pressures from groundwater model and soil boring")
                uc_s.MyXML.Add_SimpleText("Water Pressures (kN/m): " & uc_s.Name)
                Dim Y_at_TOP_of_zone As Double
                Dim y_loc As Double
                Dim K1 As Double
                ' When uc_s.fb is False, this mode falls back to the hydrostatic calculation.
                If Not uc_s.fb Then
                    Call Water_Hydrostatic(BelowDL, D6, uc_s, d2, Modifier, Deep4)
                ElseIf Modifier.UseCustomLineMode = True Then
                    ' The wall x position is rounded to GetInt(2) decimals before the surface
                    ' lookup.
                    Y_at_TOP_of_zone = Math.Round(D6.RES.x, BinaryResources.GetInt(2))
                    y_loc = SurfaceCalculations.Y_SurfaceGeneral(BelowDL, Y_at_TOP_of_zone, Modifier, iT)
                    K1 = SurfaceCalculations.Y_SurfaceGeneral(BelowDL, uc_s.RightSurface(BinaryResources.GetInt(1)).X, Modifier, iT)
                    If y_loc >= K1 Then
                        PT4 = Math.Round(D6.RES.x, BinaryResources.GetInt(2))
                    Else
                        PT4 = uc_s.RightSurface(BinaryResources.GetInt(1)).X
                    End If
                    ' Equivalent borings are generated at the wall x and at the x of
                    ' RightSurface(GetInt(1)), written into fA2P_Y1 and fA2P_Y2. These two borings
                    ' feed Water_SimpleFlow.
                    Modifier.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BinaryResources.GetInt(1), D6.RES.x, Modifier,
                                                                                                fA2P_Y1, SurfaceConditions, iT)
                    Modifier.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BinaryResources.GetInt(1), uc_s.RightSurface(BinaryResources.GetInt(1)).X,
                                                                                                Modifier, fA2P_Y2, SurfaceConditions, iT)
                    ' The zone adjustment runs only when SoilZones.Count exceeds GetInt(1). Each
                    ' boring is adjusted at its own x.
                    If Modifier.SoilZones.Count > BinaryResources.GetInt(1) Then
                        SoilModel.SoilZone.AdjustBoringForZones(fA2P_Y1, BelowDL, D6.RES.x, SurfaceConditions, Modifier.SoilZones)
                        SoilModel.SoilZone.AdjustBoringForZones(fA2P_Y2, BelowDL, uc_s.RightSurface(BinaryResources.GetInt(1)).X, SurfaceConditions, Modifier.SoilZones)
                    End If
                    Water_SimpleFlow(BelowDL, D6, uc_s, d2, fA2P_Y1, SurfaceConditions, Modifier.ProjectInfo, Modifier.Walls(BinaryResources.GetInt(1)).GroundWater, Deep4, fA2P_Y2)
                Else
                    ' Without the custom line mode, both borings are built from tempBoring through
                    ' CopyTo and then zone-adjusted at their own x positions.
                    tempBoring.CopyTo(fA2P_Y1_TEMP, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                    tempBoring.CopyTo(fA2P_Y2, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
                    If Modifier.SoilZones.Count > BinaryResources.GetInt(1) Then
                        SoilModel.SoilZone.AdjustBoringForZones(fA2P_Y1_TEMP, BelowDL, D6.RES.x, SurfaceConditions, Modifier.SoilZones)
                        SoilModel.SoilZone.AdjustBoringForZones(fA2P_Y2, BelowDL, uc_s.RightSurface(BinaryResources.GetInt(1)).X, SurfaceConditions, Modifier.SoilZones)
                    End If
                    Water_SimpleFlow(BelowDL, D6, uc_s, d2, fA2P_Y1_TEMP, SurfaceConditions, Modifier.ProjectInfo, Modifier.Walls(BinaryResources.GetInt(1)).GroundWater, Deep4, fA2P_Y2)
                End If
            Case 2
                Deep4?.WriteMSG("Determining water pressures from Finite Difference Flow Analysis at each wall interval")
                uc_s.MyXML.Add_SimpleText("Water Pressures (kN/m): " & uc_s.Name)
                ' MyWall.UseRT_Wall selects which pair of flow solver and stress calculation runs.
                Dim UseRT As Boolean = MyWall.UseRT_Wall
                If Not UseRT Then
                    ' The iteration count comes from WaterFlowSuggestedIterations, using the
                    ' larger of WaterData.Z and PrimaryValue. Calculate_GWT_SoilStresses is called
                    ' only after the flow solve.
                    Solve_FiniteDifferenceFlow(BelowDL, WaterFlowSuggestedIterations(tempBoring, SurfaceConditions, Math.Max(uc_s.WaterData.Z, uc_s.WaterData.PrimaryValue)),
                                               D6, uc_s, uc_s.WaterData, Plt, tempProject.UnitSystem, SurfaceConditions, SoilCodes, Modifier, Lines,
                                               tempBoring, bPAB_Ran, Modifier.Walls(Lines).MyWall, LineLoadLocationCorrected, iT)
                    Calculate_GWT_SoilStresses(uc_s.ReferenceFactors, uc_s.WaterData, BelowDL, uc_s, tempBoring, MyWall, tempProject.UnitSystem,
                                               SurfaceConditions, Modifier, SoilCodes, iT)
                ElseIf If(UseRT, 1, 0) = BinaryResources.GetInt(0) Then
                    ' The RT variant uses a fixed iteration argument of GetInt(45) and the tie
                    ' rods of Walls(GetInt(1)), then computes its own stresses.
                    Solve_FiniteDifferenceFlow_RT_Wal(BelowDL, BinaryResources.GetInt(45), Modifier.Walls(BinaryResources.GetInt(1)).TieRods, D6, uc_s, uc_s.WaterData, Plt,
                                                      tempProject.UnitSystem, SurfaceConditions, SoilCodes, Modifier, tempBoring, bPAB_Ran, MyWall,
                                                      LineLoadLocationCorrected, iT)

                    Calculate_GWT_SoilStresses_RT_Wal(uc_s.ReferenceFactors, uc_s.WaterData, BelowDL, uc_s, tempBoring, MyWall,
                                                      tempProject.UnitSystem, SurfaceConditions, Modifier,
                                                      Modifier.Walls(BinaryResources.GetInt(1)).TieRods, SoilCodes, iT)
                End If
                ' The surcharge and FShyd steps each sit in their own Try with an empty Catch. A
                ' failure in either is discarded and the later steps still run.
                Try
                    Calculate_GWT_SurchargeStresses(uc_s.ReferenceFactors, uc_s.WaterData, BelowDL, uc_s, tempBoring, D6,
                                                    tempProject.UnitSystem, SurfaceConditions, Modifier, SoilCodes,
                                                    Modifier.Walls(Lines).MyWall, Modifier.GetWallSection(Lines, iT), iT)
                Catch ex As Exception
                End Try
                Try
                    Calculate_GWT_FShyd(uc_s.ReferenceFactors, BelowDL, Modifier, tempProject.UnitSystem, SoilCodes, iT)
                Catch ex As Exception
                End Try
            Case 7
                ' This mode runs only when Lines equals 0. Its log and heading texts come from
                ' TextDecoder.Decode.
                If Lines = 0 Then
                    Deep4?.WriteMSG(TextDecoder.Decode("", 59619))
                    Try
                        uc_s.MyXML.Add_SimpleText(TextDecoder.Decode("", 58757) & uc_s.Name)
                        ' This runs the multi-wall transient solve, then the stresses, then FShyd.
                        ' The outer Try discards any failure, so an exception in the solve also
                        ' skips the stress step.
                        GroundWaterSolver.SeepageSolver.Solve_FiniteDifferenceFlowMultipleWallsTransientFlow(BelowDL, WaterFlowSuggestedIterations(tempBoring, SurfaceConditions, Math.Max(uc_s.WaterData.Z, uc_s.WaterData.PrimaryValue)),
                                                                                                            uc_s, Plt, tempProject.UnitSystem, SurfaceConditions, SoilCodes, Modifier,
                                                                                                            tempBoring, bPAB_Ran, iT)
                        GroundWaterSolver.SeepageSolver.Calculate_GWT_SoilStresses_MultWALLS(uc_s.ReferenceFactors, BelowDL, tempBoring, tempProject.UnitSystem,
                                                                                            SurfaceConditions, Modifier, SoilCodes, iT, uc_s)
                        Try
                            Calculate_GWT_FShyd(uc_s.ReferenceFactors, BelowDL, Modifier, tempProject.UnitSystem, SoilCodes, iT)
                        Catch exInner As Exception
                        End Try
                    Catch ex As Exception
                    End Try
                End If
            Case 3
                uc_s.MyXML.Add_SimpleText("Water Pressures (kN/m): " & uc_s.Name)
                Deep4?.WriteMSG("Calculating from custom polyline")
                ' Water pressures come from the stage's custom polyline.
                Call Water_Custom(BelowDL, D6, uc_s, Deep4)
            Case 4
                uc_s.MyXML.Add_SimpleText("Water Pressures (kN/m): " & uc_s.Name)
                Deep4?.WriteMSG("Calculating geometric mean as boring has insufficient sampling")
                ' The one-dimensional balanced calculation is used without wall thickness.
                Call Water_Balanced1D(BelowDL, D6, uc_s, d2, Modifier, Deep4)
            Case 5
                uc_s.MyXML.Add_SimpleText("Water Pressures (kN/m): " & uc_s.Name)
                Deep4?.WriteMSG("Calculating geometric mean as boring has insufficient sampling with wall thickness")
                ' This is the same balanced calculation, with wall thickness taken into account.
                Call Water_Balanced1D_WithWallThickness(BelowDL, D6, uc_s, d2, Modifier, Deep4)
        End Select
        ' This step runs after every mode, including unmatched ones. Its exceptions are discarded,
        ' so the Sub never fails here.
        Try
            Call HydraulicGradient_Calculate(D6, BelowDL, d2, tempProject, MyWall, uc_s, Modifier)
        Catch ex As Exception
        End Try
    End Sub


#End Region

End Module
