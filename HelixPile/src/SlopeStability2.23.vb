' Evaluates candidate slip surfaces for slope stability. It checks a surface point by point
' against angle limits, extends an initial line's end segments to meet the stage's ground profile,
' and runs one limit-equilibrium case on the current analysis object. That object's fields
' (slices, FactorOfSafety, Radius, moment and force totals) carry state from slice building
' through load placement to the solver, so those steps must run in the order shown.
' ExamineSlidingSurfaceToExistingAuto chains generation, the angle check and
' AnalyzeSlopeStabilityCase, then reads FactorOfSafety from the same instance. searchSettings.Type
' selects which solver routine runs, and a shared routine repeats a mobilization analysis for each
' flagged stage.
Imports System.Numerics

Partial Friend Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Tests every surface point index from the loop range with
        ''' CheckSurfaceIsReasonableSpecificPoint, against the ground arrays and two
        ''' resource-supplied limits. The first failing point ends the method with the early-exit
        ''' result, and only a surface whose visited points all pass reaches the final return.
        ''' </summary>
        Public Shared Function SlopeSurfaceMeetsAngleLimitCriteria(ByRef surface As SurfaceLineModule.SurfaceLine, ByRef groundX As Double(), ByRef groundY As Double(), ByRef searchSettings As SlopeSearchSettings) As Boolean
            ' The start, step and end offset all come from resources, and the upper bound is taken
            ' on a resource-selected dimension of Points, so the set of visited indices depends on
            ' those values and not on a fixed count.
            For pointIndex As Integer = BinaryResources.GetInt(0) To surface.Points.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If Not CheckSurfaceIsReasonableSpecificPoint(surface, groundX, groundY, pointIndex, searchSettings, BinaryResources.GetDouble(2718), BinaryResources.GetDouble(99)) Then
                    Return BinaryResources.GetInt(1) <> 0
                End If
            Next
            Return BinaryResources.GetInt(0) <> 0
        End Function

        ''' <summary>
        ''' Builds one candidate surface, rejects it if it fails the angle check, and otherwise
        ''' analyzes it and keeps the lowest factor of safety seen. minFactor and bestSurface are
        ''' ByRef, so the caller's running minimum is updated in place across repeated calls.
        ''' Because only a strictly smaller factor replaces minFactor, the caller must seed it above
        ''' any expected factor. Example: minFactor 1.40 and a candidate at 1.25 give minFactor 1.25
        ''' and the candidate in bestSurface, while a candidate at 1.60 changes neither.
        ''' </summary>
        Public Function ExamineSlidingSurfaceToExistingAuto(ByRef stageIndex As Integer, ByRef minFactor As Double, ByRef bestSurface As SurfaceLineModule.SurfaceLine, ByRef startX As Double, ByRef endX As Double, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef side As Integer, ByRef boringData As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef searchSettings As SlopeSearchSettings, ByRef sliceCount As Integer, ByRef caseIndex As Integer, ByRef useSupports As Boolean, ByRef groundX As Double(), ByRef groundY As Double(), ByRef detailed As Boolean, ByRef loadX As Double, ByRef loadZ As Double, ByRef slip As SlipPoint, ByRef slipRadius As Double, ByRef leftPoint As GraphDrawing2.DataPoint, ByRef rightPoint As GraphDrawing2.DataPoint, ByRef leftSideForce As Double, ByRef biasValue As Double, ByRef nailOption As Boolean, ByRef extraPoint As GraphDrawing2.DataPoint, ByRef extraFlag As Boolean, ByRef log As FileUtilities.LogFile, ByRef writeLog As Boolean, ByRef project As CountryLookup.ProjectModel) As Boolean
            Dim candidate As New SurfaceLineModule.SurfaceLine()
            ' The generation outcome is kept and returned at the end, so the caller learns that a
            ' surface was built even when it was analyzed and did not beat the current minimum.
            Dim generated As Boolean = SlopeStability2.GenerateReasonableCustomSurfaceNew(stageIndex, section, startX, endX, candidate, searchSettings.AUTO_nP, side, codeSet, boringData, soilLayers, searchSettings, project)
            ' The angle check runs whether or not generation succeeded; a failing candidate
            ' returns at once without touching minFactor or bestSurface.
            If Not SlopeSurfaceMeetsAngleLimitCriteria(candidate, groundX, groundY, searchSettings) Then
                Return BinaryResources.GetInt(1) <> 0
            End If
            If generated Then
                ' The status compared here comes from AnalyzeSlopeStabilityCase, which sets it to
                ' -1 when slices have a negative height. A status below the resource threshold
                ' exits before FactorOfSafety is read, so the running minimum is left unchanged.
                If AnalyzeSlopeStabilityCase(stageIndex, section, codeSet, side, boringData, soilLayers, searchSettings, slip, slipRadius, sliceCount, caseIndex, groundX, groundY, useSupports, leftPoint, rightPoint, leftSideForce, biasValue, candidate, detailed, loadX, loadZ, BinaryResources.GetDouble(9), nailOption, extraPoint, extraFlag, BinaryResources.GetInt(0) <> 0, log, writeLog, project.Walls, project) < BinaryResources.GetInt(1) Then
                    Return BinaryResources.GetInt(1) <> 0
                End If
                ' The solver called inside AnalyzeSlopeStabilityCase leaves its result in this
                ' instance's FactorOfSafety, so it must be read right after that call and before
                ' any other analysis runs on this object.
                Dim factor As Double = Me.FactorOfSafety
                If factor < minFactor Then
                    minFactor = factor
                    candidate.Copy(candidate, bestSurface)
                End If
            End If
            Return generated
        End Function

        ''' <summary>
        ''' Returns a copy of initialLine whose first and/or last point is moved to the place where
        ''' the corresponding end segment, extended as a straight line, meets the stage's ground
        ''' profile. If no intersection is found, Find_VALatX is tried on that point. If both fail,
        ''' Nothing is returned.
        ''' </summary>
        Public Function GenerateSlidingSurfaceFromInitialLine(ByRef initialLine As SurfaceLineModule.SurfaceLine, ByRef section As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, ByRef endMode As Integer) As SurfaceLineModule.SurfaceLine
            Dim result As SurfaceLineModule.SurfaceLine = Nothing
            Dim groundX As Double() = Nothing, groundY As Double() = Nothing
            Dim hitX As Double, hitY As Double
            ' A line without points returns Nothing before the ground arrays are built.
            If initialLine.Points Is Nothing Then
                Return Nothing
            End If
            Dim slope As Double
            Dim segment As Integer, lastIndex As Integer
            ' Fills groundX and groundY for this stage; both the line intersection and the
            ' Find_VALatX fallback read these arrays.
            SetGroundSurfaceArray(stageIndex, section, groundX, groundY, BinaryResources.GetInt(0) <> 0)
            ' Slopes below are always computed from initialLine's points, while every adjusted
            ' coordinate is written to result.
            initialLine.Copy(initialLine, result)
            lastIndex = initialLine.Points.GetUpperBound(BinaryResources.GetInt(1))
            ' Which end is adjusted depends on how lastIndex compares with a resource value. Above
            ' it, both ends are adjusted. Equal to it, endMode picks one end. Below it, result is
            ' returned unchanged.
            If lastIndex > BinaryResources.GetInt(0) Then
                segment = BinaryResources.GetInt(1)
                ' Slope of the first adjusted segment as rise over run. Example: points (2, 5) and
                ' (6, 3) give (3 - 5) / (6 - 2) = -0.5. Equal X values make this Double division
                ' give an infinite or NaN slope rather than raise an exception.
                slope = (initialLine.Points(segment + BinaryResources.GetInt(0)).Y - initialLine.Points(segment).Y) / (initialLine.Points(segment + BinaryResources.GetInt(0)).X - initialLine.Points(segment).X)
                ' The line through the segment's start point with this slope is intersected with
                ' the ground; on success the hit coordinates replace result's first point.
                If StageArrayUtils.Find_Line_SurfaceIntersection(initialLine.Points(segment).X, initialLine.Points(segment).Y, slope, hitX, hitY, groundX, groundY, BinaryResources.GetInt(0) <> 0) Then
                    result.Points(BinaryResources.GetInt(1)).X = hitX
                    result.Points(BinaryResources.GetInt(1)).Y = hitY
                ElseIf Not GeometryHelpers.Find_VALatX(groundX, groundY, result.Points(BinaryResources.GetInt(1)).X, result.Points(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(1)) Then
                    Return Nothing
                End If
                ' The last segment is anchored at its own start point, so the extension runs from
                ' there through the final point toward the ground.
                segment = lastIndex - BinaryResources.GetInt(0)
                slope = (initialLine.Points(segment + BinaryResources.GetInt(0)).Y - initialLine.Points(segment).Y) / (initialLine.Points(segment + BinaryResources.GetInt(0)).X - initialLine.Points(segment).X)
                If StageArrayUtils.Find_Line_SurfaceIntersection(initialLine.Points(segment).X, initialLine.Points(segment).Y, slope, hitX, hitY, groundX, groundY, BinaryResources.GetInt(0) <> 0) Then
                    result.Points(lastIndex).X = hitX
                    result.Points(lastIndex).Y = hitY
                ElseIf Not GeometryHelpers.Find_VALatX(groundX, groundY, result.Points(lastIndex).X, result.Points(lastIndex).Y, BinaryResources.GetInt(1)) Then
                    Return Nothing
                End If
            ElseIf lastIndex = BinaryResources.GetInt(0) Then
                ' endMode -1 adjusts only the first end, using the same intersection and fallback
                ' steps as above.
                If endMode = -1 Then
                    segment = BinaryResources.GetInt(1)
                    slope = (initialLine.Points(segment + BinaryResources.GetInt(0)).Y - initialLine.Points(segment).Y) / (initialLine.Points(segment + BinaryResources.GetInt(0)).X - initialLine.Points(segment).X)
                    If StageArrayUtils.Find_Line_SurfaceIntersection(initialLine.Points(segment).X, initialLine.Points(segment).Y, slope, hitX, hitY, groundX, groundY, BinaryResources.GetInt(0) <> 0) Then
                        result.Points(BinaryResources.GetInt(1)).X = hitX
                        result.Points(BinaryResources.GetInt(1)).Y = hitY
                    ElseIf Not GeometryHelpers.Find_VALatX(groundX, groundY, result.Points(BinaryResources.GetInt(1)).X, result.Points(BinaryResources.GetInt(1)).Y, BinaryResources.GetInt(1)) Then
                        Return Nothing
                    End If
                ElseIf endMode = BinaryResources.GetInt(0) Then
                    segment = lastIndex - BinaryResources.GetInt(0)
                    slope = (initialLine.Points(segment + BinaryResources.GetInt(0)).Y - initialLine.Points(segment).Y) / (initialLine.Points(segment + BinaryResources.GetInt(0)).X - initialLine.Points(segment).X)
                    If StageArrayUtils.Find_Line_SurfaceIntersection(initialLine.Points(segment).X, initialLine.Points(segment).Y, slope, hitX, hitY, groundX, groundY, BinaryResources.GetInt(0) <> 0) Then
                        result.Points(lastIndex).X = hitX
                        result.Points(lastIndex).Y = hitY
                    ElseIf Not GeometryHelpers.Find_VALatX(groundX, groundY, result.Points(lastIndex).X, result.Points(lastIndex).Y, BinaryResources.GetInt(1)) Then
                        Return Nothing
                    End If
                End If
            End If
            ' Reaches here with at most the two end points changed; all interior points keep
            ' initialLine's coordinates.
            Return result
        End Function

        ''' <summary>
        ''' Runs one analysis case on this instance. It builds a single-case code set, sets the
        ''' Type-dependent flags and slices, then places vertical loads. When BackwardEi is set, it
        ''' also sums moment terms. The routine selected by searchSettings.Type then runs. The
        ''' returned status is the initial resource value, or -1 when a slice has negative height.
        ''' Analysis continues after -1, so the instance fields are filled either way and the caller
        ''' decides whether to use them.
        ''' </summary>
        Public Function AnalyzeSlopeStabilityCase(ByRef stageIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef side As Integer, ByRef boringData As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef searchSettings As SlopeSearchSettings, ByRef slip As SlipPoint, ByRef slipRadius As Double, ByRef sliceCount As Integer, ByRef caseIndex As Integer, ByRef groundX As Double(), ByRef groundY As Double(), ByRef useSupports As Boolean, ByRef leftPoint As GraphDrawing2.DataPoint, ByRef rightPoint As GraphDrawing2.DataPoint, ByRef leftSideForce As Double, ByRef biasValue As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByRef detailed As Boolean, ByRef loadX As Double, ByRef loadZ As Double, ByRef nailFactor As Double, ByRef nailOption As Boolean, ByRef extraPoint As GraphDrawing2.DataPoint, ByRef extraFlag As Boolean, ByRef trimSlices As Boolean, ByRef log As FileUtilities.LogFile, ByRef writeLog As Boolean, ByRef walls As WallDesign.Wall(), ByRef project As CountryLookup.ProjectModel) As Integer
            Dim status As Integer = BinaryResources.GetInt(1)
            Dim codeCase As SoilCodeDefaults.SoilCodeSet
            Dim codeCaseFlag As Boolean
            ' codeCase holds one case, taken from ReturnSlopeCodeCase for caseIndex. codeCaseFlag,
            ' set by that call, is passed on to the load and reduction routines.
            codeCase = New SoilCodeDefaults.SoilCodeSet(BinaryResources.GetInt(1))
            codeCase.Cases(BinaryResources.GetInt(1)) = SlopeStability2.ReturnSlopeCodeCase(stageIndex, codeSet, caseIndex, section, searchSettings, codeCaseFlag)
            ' Holds nailFactor's value at this point; it later scales the reinforcement force
            ' added to BaseLength.
            Dim reinforcementFactor As Double = nailFactor
            Dim useAlternateForce As Boolean = BinaryResources.GetInt(1) <> 0
            ' ExternalPressure is reset here and overwritten on the Morgenstern-Price path by the
            ' correction factor applied to FactorOfSafety, so it records that factor.
            Me.ExternalPressure = BinaryResources.GetDouble(9)
            Dim fullSlices As Boolean = BinaryResources.GetInt(0) <> 0
            ' Nail results are allocated only when the section has nails beyond the resource count
            ' and none exist yet. Later calls reuse the existing allocation.
            If section.SoilNails.Count > BinaryResources.GetInt(1) AndAlso Me.NailResults Is Nothing Then
                ResizeNailResults(section.SoilNails.Count - BinaryResources.GetInt(0), BinaryResources.GetInt(0) <> 0)
            End If
            ' Types 0 and 4 set BackwardEi, which gates the moment block below; types 1 and 3 set
            ' IsCircular and HasSurcharge. Flags not assigned for a given type keep whatever value
            ' an earlier call left on this instance.
            Select Case searchSettings.Type
                Case 0
                    Me.BackwardEi = BinaryResources.GetInt(0) <> 0
                    Me.IsCircular = BinaryResources.GetInt(0) <> 0
                Case 1, 3
                    Me.IsCircular = BinaryResources.GetInt(0) <> 0
                    Me.HasSurcharge = BinaryResources.GetInt(0) <> 0
                Case 4
                    Me.BackwardEi = BinaryResources.GetInt(0) <> 0
            End Select
            ' Radius, left side force and bias are stored on the instance before SetSlices, and
            ' DR_Side records the side for routines that read it.
            Me.Radius = slipRadius
            Me.LeftForce = leftSideForce
            Me.Bias = biasValue
            DR_Side = side
            ' SetSlices builds Me.Slices from the surface or slip circle; every later load, force
            ' and solver step reads these slices. Its final argument differs from the one used by
            ' the tip-wedge variant.
            SetSlices(stageIndex, side, section, boringData, soilLayers, searchSettings, slip, slipRadius, sliceCount, codeSet, Me.IsCircular, groundX, groundY, useSupports, leftPoint, rightPoint, leftSideForce, biasValue, surface, detailed, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), trimSlices, fullSlices, project, BinaryResources.GetInt(0) <> 0)
            ' Wave pressures are applied to the slice surface only when enabled and the first
            ' wall's stage uses a design method above the resource value.
            If searchSettings.UseWavePressuresOnSurface AndAlso section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).WaveSettings.DesignMethod > BinaryResources.GetInt(1) Then
                ApplyWavePressuresOnSliceSurface(section, stageIndex, searchSettings)
            End If
            ' A negative slice height changes only the returned status; the remaining steps still
            ' run.
            If HasNegativeHeight() Then
                status = -1
            End If
            ' Adds vertical loads to the slices, using BottomElevation and CenterY taken from the
            ' slices just built.
            Qy_Slice(stageIndex, Me.BottomElevation, Me.CenterY, Me, searchSettings, section, codeCase, side, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), codeCaseFlag, slip, project)
            ' Moment terms are accumulated only when BackwardEi is set. Cohesion receives
            ' ExternalLoad plus the seismic term. BaseLength sums support resistance, nail force,
            ' facing force and scaled reinforcement force. Example: 120 + 30 + 5 + 40 × 0.5 = 175.
            If Me.BackwardEi Then
                Me.ExternalLoad = MQX_Loads(section, stageIndex, codeCase, Me, slip, codeCaseFlag, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), loadX, loadZ, project)
                ' The seismic moment is scaled by the case's F_EQ. When EQ_Use is off,
                ' BaseElevation is not assigned here, so the sum below uses whatever value the
                ' field already holds.
                If section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).EQ_Use Then
                    Me.BaseElevation = M_seismic_AX(Me, slip.Y, BinaryResources.GetInt(0) <> 0, side) * codeCase.Cases(BinaryResources.GetInt(1)).F_EQ
                End If
                Me.Cohesion = Me.ExternalLoad + Me.BaseElevation
                ' Wall resistance is computed with the full codeSet, not the single-case codeCase,
                ' and receives the walls array separately from project.
                Me.WallResistance = MresistWalls(stageIndex, side, searchSettings, Me, slip, slipRadius, section, Me.WallForce, codeSet, boringData, soilLayers, detailed, log, writeLog, walls, project)
                Me.BaseLength = CDbl(Mresist_Supports(stageIndex, section, side, Me, searchSettings, slip, soilLayers, boringData, codeSet, slipRadius, useSupports, detailed, project, BinaryResources.GetInt(0) <> 0))
                Dim nailForce As Double = Bishop_PlaceSoilNailFxFyMXY(Me, section, stageIndex, codeCase, soilLayers, boringData, searchSettings, slip, nailFactor, nailOption, project)
                Me.BaseLength += nailForce
                Dim facingForce As Double = Mresist_SoilNailFacigns(section, stageIndex, slip, codeSet)
                Me.BaseLength += facingForce
                ' This reinforcement object is built from resource-supplied arguments and used
                ' only to call SoilReinf_FxFyMXY on this instance.
                Dim reinforcement As New AnchorModule.SoilReinforcement(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                Dim reinforcementForce As Double = reinforcement.SoilReinf_FxFyMXY(Me, section, stageIndex, codeCase, soilLayers, boringData, searchSettings, slip, side, project, detailed)
                Me.BaseLength += reinforcementForce * reinforcementFactor
                ' Adds the vertical end soil forces from the first wall's stage settings and that
                ' stage's water data.
                MomentForces_VerticalEndSoilForces(searchSettings, section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex), stageIndex, Me, section.Water(BinaryResources.GetInt(1), stageIndex), boringData, section.Walls(BinaryResources.GetInt(1)).MyWall, soilLayers, codeSet, section, useSupports, detailed, slip, section.Walls(BinaryResources.GetInt(1)).Settings, project)
            End If
            Select Case searchSettings.Type
                Case 0
                    ' The first slice's water moment, scaled by F_WaterDR from codeSet, is added
                    ' to ExternalLoad before Slope_Bishop reads it.
                    Dim bishopWaterMoment As Double = Slope_FirstSliceWaterMoment(Me, slip, side)
                    Me.ExternalLoad += bishopWaterMoment * codeSet.Cases(BinaryResources.GetInt(1)).F_WaterDR
                    Slope_Bishop(stageIndex, section, Me, searchSettings, boringData, side, slip, Me.BottomElevation, Me.CenterY, section.ProjectInfo.UnitSystem, soilLayers, codeCase)
                Case 1, 3
                    ' Within this branch, the type is compared to a resource value to decide
                    ' whether useAlternateForce is switched before the solver.
                    If searchSettings.Type = BinaryResources.GetInt(2) Then
                        useAlternateForce = BinaryResources.GetInt(0) <> 0
                    End If
                    ' Slice forces are placed in a fixed order: water moments, then supports,
                    ' nails and reinforcements, then facings, loads, waves, base reduction, the
                    ' active wall and support resistances. Only after all of these does
                    ' Slope_MorgensternPrice run, because it reads the totals on the slices.
                    MP_CalculateMXwater(Me)
                    If searchSettings.UseAvailableNailShearMethod Then
                        ' Mobilized-shear results are cleared before the three mobilized-shear
                        ' placers accumulate into them.
                        MP_ResetMobShearResults(Me)
                        MP_PlaceSupportFxFyMXY_MobilizedShear(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings, useSupports, detailed, project)
                        MP_PlaceSoilNailFxFyMXY_MobilizedShear(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings, nailFactor, nailOption, project)
                        MP_PlaceSoilReinforcementsFxFyMXY_MobilizedShear(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings, project, detailed)
                    Else
                        MP_PlaceSupportFxFyMXY(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings, useSupports, detailed, project)
                        MP_PlaceSoilNailFxFyMXY(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings, nailFactor, nailOption, project)
                        MP_PlaceSoilReinforcementsFxFyMXY(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings, project, detailed)
                    End If
                    MP_PlaceSoilNailFacingFxFyMXY(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings)
                    MP_LoadsAddQX_MFX(stageIndex, side, section.LineLoads, section.Surcharges, Me.Slices, section, codeCase, codeCaseFlag, BinaryResources.GetInt(1), slip, loadX, loadZ, project.Footings, project)
                    ' With And, both operands are evaluated, so the first wall's stage data is
                    ' read even when wave pressures are disabled.
                    If searchSettings.UseWavePressures And section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).WaveSettings.DesignMethod > BinaryResources.GetInt(1) Then
                        MP_WavePressureQx_MFX(stageIndex, Me.Slices, side, section)
                    End If
                    ' Base parameters are reduced by the combination factors after all loads are
                    ' placed and before the solver runs.
                    ReduceSliceBaseParametersForCombinationFS_RES(Me.Slices, section, stageIndex, codeSet, codeCaseFlag, codeCase)
                    MP_PlaceActiveWallFxFyMXY(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings, slip, detailed, log, writeLog, project)
                    SetSupportElementResistances(section.Surcharges2, stageIndex, section, side, Me, searchSettings, slip, soilLayers, boringData, codeSet, searchSettings.UseAvailableNailShearMethod)
                    If searchSettings.UseAvailableNailShearMethod Then
                        ' The mobilized shear is calculated only after every placement, including
                        ' SetSupportElementResistances, has run.
                        MP_MobShearCalculate(Me)
                    End If
                    If searchSettings.IsNailSpacingFixed Then
                        ' Wall Z components are placed on the slices only when nail spacing is
                        ' fixed.
                        PlaceWallFZcomponentsOnSlices(stageIndex, Me, section, codeSet)
                    End If
                    ' The Morgenstern-Price routine receives the full codeSet and the
                    ' useAlternateForce value chosen above.
                    Slope_MorgensternPrice(stageIndex, section, Me, searchSettings, boringData, side, slip, Me.BottomElevation, Me.CenterY, section.ProjectInfo.UnitSystem, soilLayers, codeSet, useAlternateForce)
                    If Not searchSettings.UseAvailableNailShearMethod Then
                        ' A correction is applied only when the solver produced a result and force
                        ' corrections are enabled. The factor multiplies FactorOfSafety and is
                        ' kept in ExternalPressure. Example: FS 1.30 with correction 0.95 gives
                        ' 1.235.
                        If Me.HasResult And searchSettings.MP_ApplyForceCorrectionsForNails Then
                            Dim forceCorrection As Double = CorrectionRebalanceSliceForceBalanceX(Me.Slices, BinaryResources.GetDouble(69), section.ProjectInfo)
                            Me.ExternalPressure = forceCorrection
                            Me.FactorOfSafety *= forceCorrection
                        End If
                    ElseIf Me.HasResult And searchSettings.MP_ApplyForceCorrectionsForNails Then
                        ' On the mobilized-shear path, the correction rebalances mobilized shear
                        ' instead of the X force balance, with the same effect on FactorOfSafety
                        ' and ExternalPressure.
                        Dim shearCorrection As Double = CorrectionRebalanceSliceMobShear(Me.Slices, BinaryResources.GetDouble(69), section.ProjectInfo)
                        Me.ExternalPressure = shearCorrection
                        Me.FactorOfSafety *= shearCorrection
                    End If
                Case 4
                    ' Type 4 uses the same first-slice water step as type 0, then Slope_Ordinary.
                    Dim ordinaryWaterMoment As Double = Slope_FirstSliceWaterMoment(Me, slip, side)
                    Me.ExternalLoad += ordinaryWaterMoment * codeSet.Cases(BinaryResources.GetInt(1)).F_WaterDR
                    Slope_Ordinary(stageIndex, section, Me, searchSettings, boringData, side, slip, Me.BottomElevation, Me.CenterY, section.ProjectInfo.UnitSystem, soilLayers, codeCase)
            End Select
            ' Only the status is returned; the factor of safety and force totals stay on the
            ' instance for the caller to read.
            Return status
        End Function

        ''' <summary>
        ''' Tip-wedge variant of the case analysis. It uses the same code-case setup, flags and
        ''' slice building, with a different final SetSlices argument. It skips the wall, support
        ''' and seismic moment block and adds one synthetic line load built from lineLoadPz,
        ''' lineLoadX and lineLoadZ. The solver runs only when Type equals one of two resource
        ''' values; for other types no solver runs after the loads are placed.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityCaseTipWedge(ByRef stageIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef side As Integer, ByRef boringData As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef searchSettings As SlopeSearchSettings, ByRef slip As SlipPoint, ByRef slipRadius As Double, ByRef sliceCount As Integer, ByRef caseIndex As Integer, ByRef groundX As Double(), ByRef groundY As Double(), ByRef useSupports As Boolean, ByRef leftPoint As GraphDrawing2.DataPoint, ByRef rightPoint As GraphDrawing2.DataPoint, ByRef leftSideForce As Double, ByRef biasValue As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByRef detailed As Boolean, ByRef loadX As Double, ByRef loadZ As Double, ByRef nailFactor As Double, ByRef nailOption As Boolean, ByRef extraPoint As GraphDrawing2.DataPoint, ByRef extraFlag As Boolean, ByRef trimSlices As Boolean, ByRef lineLoadPz As Double, ByRef lineLoadX As Double, ByRef lineLoadZ As Double, ByRef project As CountryLookup.ProjectModel)
            Dim fullSlices As Boolean = BinaryResources.GetInt(0) <> 0
            Dim codeCase As SoilCodeDefaults.SoilCodeSet
            Dim codeCaseFlag As Boolean
            Dim useAlternateForce As Boolean
            Dim wedgeLoad As LineLoads.LineLoad
            codeCase = New SoilCodeDefaults.SoilCodeSet(BinaryResources.GetInt(1))
            codeCase.Cases(BinaryResources.GetInt(1)) = SlopeStability2.ReturnSlopeCodeCase(stageIndex, codeSet, caseIndex, section, searchSettings, codeCaseFlag)
            useAlternateForce = BinaryResources.GetInt(1) <> 0
            Me.ExternalPressure = BinaryResources.GetDouble(9)
            Select Case searchSettings.Type
                Case 0
                    Me.BackwardEi = BinaryResources.GetInt(0) <> 0
                Case 1, 3
                    Me.IsCircular = BinaryResources.GetInt(0) <> 0
                    Me.HasSurcharge = BinaryResources.GetInt(0) <> 0
                Case 4
                    Me.BackwardEi = BinaryResources.GetInt(0) <> 0
            End Select
            Me.Radius = slipRadius
            Me.LeftForce = leftSideForce
            Me.Bias = biasValue
            DR_Side = side
            SetSlices(stageIndex, side, section, boringData, soilLayers, searchSettings, slip, slipRadius, sliceCount, codeSet, Me.IsCircular, groundX, groundY, useSupports, leftPoint, rightPoint, leftSideForce, biasValue, surface, detailed, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), trimSlices, fullSlices, project, BinaryResources.GetInt(1) <> 0)
            Qy_Slice(stageIndex, Me.BottomElevation, Me.CenterY, Me, searchSettings, section, codeCase, side, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), codeCaseFlag, slip, project)
            ' The line load is sized for the stage before its per-stage arrays are indexed by
            ' stageIndex; activity, Pz and Z are set per stage, while the X position is a single
            ' value.
            wedgeLoad = New LineLoads.LineLoad()
            SummaryTableBuilder.RedimLineLoad(wedgeLoad, stageIndex)
            wedgeLoad.IsActive(stageIndex) = BinaryResources.GetInt(0) <> 0
            wedgeLoad.PzLoads(stageIndex) = lineLoadPz
            wedgeLoad.XPosition = lineLoadX
            wedgeLoad.ZPositions(stageIndex) = lineLoadZ
            ' Adds this line load's vertical effect to the slices, after Qy_Slice has placed the
            ' section's own vertical loads.
            Qy_LineLoad(stageIndex, wedgeLoad, section, Me, BinaryResources.GetDouble(9), project)
            Dim analysisType As Integer = searchSettings.Type
            If analysisType = BinaryResources.GetInt(0) OrElse analysisType = BinaryResources.GetInt(2) Then
                If searchSettings.Type = BinaryResources.GetInt(2) Then
                    useAlternateForce = BinaryResources.GetInt(0) <> 0
                End If
                MP_CalculateMXwater(Me)
                ' On the mobilized-shear path only nails are placed before MP_MobShearCalculate
                ' runs, so facings and reinforcements placed afterward are not part of that
                ' calculation.
                If searchSettings.UseAvailableNailShearMethod Then
                    MP_ResetMobShearResults(Me)
                    MP_PlaceSoilNailFxFyMXY_MobilizedShear(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings, nailFactor, nailOption, project)
                    MP_MobShearCalculate(Me)
                Else
                    MP_PlaceSoilNailFxFyMXY(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings, nailFactor, nailOption, project)
                End If
                MP_PlaceSoilNailFacingFxFyMXY(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings)
                MP_PlaceSoilReinforcementsFxFyMXY(Me, section, stageIndex, codeSet, soilLayers, boringData, searchSettings, project, detailed)
                ' Uses the tip-wedge version of the horizontal load routine, with the section's
                ' line loads, surcharges and footings.
                MP_LoadsAddQX_MFX_TipWedgeAnalysis(stageIndex, side, section.LineLoads, section.Surcharges, Me.Slices, section, codeCase, codeCaseFlag, BinaryResources.GetInt(1), slip, loadX, loadZ, project.Footings, project)
                ReduceSliceBaseParametersForCombinationFS_RES(Me.Slices, section, stageIndex, codeSet, codeCaseFlag, codeCase)
                Slope_MorgensternPrice(stageIndex, section, Me, searchSettings, boringData, side, slip, Me.BottomElevation, Me.CenterY, section.ProjectInfo.UnitSystem, soilLayers, codeSet, useAlternateForce)
                ' The force-balance correction is applied only on the non-mobilized path; the
                ' mobilized-shear path here has no correction step.
                If Not searchSettings.UseAvailableNailShearMethod AndAlso (Me.HasResult And searchSettings.MP_ApplyForceCorrectionsForNails) Then
                    Dim forceCorrection As Double = CorrectionRebalanceSliceForceBalanceX(Me.Slices, BinaryResources.GetDouble(69), section.ProjectInfo)
                    Me.ExternalPressure = forceCorrection
                    Me.FactorOfSafety *= forceCorrection
                End If
            End If
        End Sub

        ''' <summary>
        ''' Runs only when the section has soil reinforcement supports and
        ''' UnitConversions.ShowPressures is set. FootingResults.Stages is cleared first, so each
        ''' call rebuilds the per-stage results from scratch.
        ''' </summary>
        Public Shared Sub AnalyzeSlopeStabilityMobilizationMSE_LEM(ByRef section As SummaryTableBuilder.DesignSection, ByRef boringData As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef caseIndex As Integer)
            If section.HasSoilReinforcementSupports() AndAlso UnitConversions.ShowPressures Then
                section.FootingResults.Stages.Clear()
                ' Stages run from a resource start to GetNumberOfStages inclusive. A stage is
                ' analyzed only when the first wall's hx flag is set for it.
                For stage As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages() Step BinaryResources.GetInt(0)
                    If section.Walls(BinaryResources.GetInt(1)).Stages(stage).hx Then
                        AnalyzeSlopeStabilityMobilizationMSE_LBASE(section, boringData, soilLayers, project, codeSet, caseIndex, stage)
                    End If
                Next
            End If
        End Sub
    End Class
End Module
