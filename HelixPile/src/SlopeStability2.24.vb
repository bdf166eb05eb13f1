' Estimates how much force each reinforcement support has to mobilize to keep a wall's slope
' stable. The shared driver builds many trial circular slip surfaces for one stage. Each circle
' passes through a base point near a support, an exit point on the ground and an offset chord
' midpoint. It hands each circle to AnalyzeSlopeStabilityCaseMSE_LE, which computes driving and
' resisting terms and then spreads any shortfall over the reinforcement it crosses. The result is
' written into each support's per-stage MAPE array as a running maximum, so MAPE is an envelope
' over all trials. The driver then reduces MAPE to MaxForce, and PassSlicesToTemporarySurface
' turns a trial's slice bases into a surface polyline.
Partial Module SlopeStability2

    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Runs the whole trial-surface search for one stage, and only when the section has
        ''' supports of the three listed types above the resource elevation. The search object, the
        ''' ground arrays and the limits are built once and reused by every trial. Each trial gets a
        ''' fresh SlopeAnalysis instance. That instance is kept in stagePlan only when ShowResults
        ''' is set, and the stage plan is attached to FootingResults at the end.
        ''' </summary>
        Public Shared Sub AnalyzeSlopeStabilityMobilizationMSE_LBASE(ByRef section As SummaryTableBuilder.DesignSection, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef codeCase As Integer, ByRef stage As Integer)
            Dim supportTypes As New List(Of Integer)
            supportTypes.Add(BinaryResources.GetInt(19))
            supportTypes.Add(BinaryResources.GetInt(20))
            supportTypes.Add(BinaryResources.GetInt(21))
            Dim supportList As New List(Of Integer)
            supportList = section.ReturnSupportListAboveElevation(BinaryResources.GetDouble(2812), supportTypes, stage)

            If supportList.Count <> 0 Then
                Dim stagePlan As New StagePlanning.Stage With {.MyN = stage}
                Dim caseNo As Integer = codeCase
                ' loadDistance is read from one wall's stage and passed to every trial, where it
                ' divides the tension capacities of the supports.
                Dim loadDistance As Double = section.Walls(BinaryResources.GetInt(1)).Stages(stage).LoadDistance
                Dim lastIndex As Integer = supportList.Count - BinaryResources.GetInt(0)
                ' The side of the analysis is read from the wall of the support at lastIndex. Its
                ' sign decides the direction of the exit-point sweep and which ground surface is
                ' used below.
                Dim side As Integer = section.Walls(section.Supports2(supportList(lastIndex)).WallIndex).Stages(stage).DR_Side

                Dim limits As New SlopeAnalysis()
                ' A throwaway instance is used only to compute the out-of-plane limits. Its
                ' BottomElevation and CenterY become limitLow and limitHigh for every trial.
                limits.SetOutOfPlane3Dlimits(stage, section.Walls(BinaryResources.GetInt(1)).MyWall, section, section.Supports(BinaryResources.GetInt(1)), project)
                Dim limitLow As Double = limits.BottomElevation
                Dim limitHigh As Double = limits.CenterY

                Dim groundX As Double() = Nothing
                Dim groundY As Double() = Nothing
                ' Fills groundX and groundY by reference. Every trial interpolates its exit
                ' elevation from these arrays.
                SetGroundSurfaceArray(stage, section, groundX, groundY, BinaryResources.GetInt(0) <> 0)

                Dim exitY As Double
                Dim slipRadius As Double
                Dim centerX As Double
                Dim centerY As Double

                Dim lastSupport As Integer = supportList.Count - BinaryResources.GetInt(0)
                ' leftX and rightX start at one support's base offset and widen to cover every
                ' listed support's base offset and end point.
                Dim leftX As Double = section.Supports2(supportList(BinaryResources.GetInt(1))).BaseOffset
                Dim rightX As Double = leftX
                Dim wallTop As Double = section.Walls(section.Supports2(supportList(BinaryResources.GetInt(1))).WallIndex).Stages(stage).WallTopActive
                Dim wallBottom As Double = section.Walls(section.Supports2(supportList(lastSupport)).WallIndex).Stages(stage).WallBottomActive

                For Each supportIndex As Integer In supportList
                    leftX = Math.Min(leftX, section.Supports2(supportIndex).BaseOffset)
                    rightX = Math.Max(rightX, section.Supports2(supportIndex).BaseOffset)
                    leftX = Math.Min(leftX, section.Supports2(supportIndex).GetEndPoint().X)
                    rightX = Math.Max(rightX, section.Supports2(supportIndex).GetEndPoint().X)
                Next

                ' The exit-point step size changes with the project's unit system, so the sweep
                ' spacing follows the units in use.
                Dim offset As Double = BinaryResources.GetDouble(17)
                If section.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                    offset = BinaryResources.GetDouble(1)
                End If

                Dim endX As Double
                ' The sweep ends one wall height (wallTop minus wallBottom) beyond the reinforced
                ' zone on the analysis side. For example, with leftX 10, wallTop 20 and wallBottom
                ' 12, a left-side sweep ends at endX 2.
                If side <= BinaryResources.GetInt(1) Then
                    endX = leftX - (wallTop - wallBottom)
                Else
                    endX = rightX + (wallTop - wallBottom)
                End If

                Dim search As SlopeSearchSettings = Nothing
                ' The search settings are copied from one support and then overridden here. The
                ' same object is then overwritten in each trial with that trial's radius, centre
                ' and slice width, so its values always describe the latest trial.
                CopySlopeSearch(section.Supports(BinaryResources.GetInt(1)), search, BinaryResources.GetInt(0) <> 0)
                search.Type = BinaryResources.GetInt(1)
                search.IncludeAct = BinaryResources.GetInt(1) <> 0
                search.IncludePas = BinaryResources.GetInt(1) <> 0
                search.UseExactRadius = BinaryResources.GetInt(0) <> 0
                search.UseSingleRadius = BinaryResources.GetInt(0) <> 0
                search.UseBlockAnalysis = BinaryResources.GetInt(1) <> 0
                search.UseUserSurface = BinaryResources.GetInt(1) <> 0
                search.UseRadiiPoints = BinaryResources.GetInt(1) <> 0

                ' When this stage flag is set, a base point between two supports on the same wall
                ' is placed midway between them, not at the next support.
                Dim useMidpoint As Boolean = section.Walls(BinaryResources.GetInt(1)).Stages(stage).hz

                ' Every exit point is tried once per factor. A factor scales how far the third
                ' circle point is pushed off the chord, so the three factors give three circle
                ' curvatures for each base/exit pair.
                Dim radiusFactors As New List(Of Double)
                radiusFactors.Add(BinaryResources.GetDouble(237))
                radiusFactors.Add(BinaryResources.GetDouble(69))
                radiusFactors.Add(BinaryResources.GetDouble(16))

                ' For each support position, the base point of the circles is tied to the next
                ' support in the list (or the midpoint rule). The last position uses the bottom of
                ' its wall's active height instead.
                For supportPos As Integer = BinaryResources.GetInt(1) To lastSupport Step BinaryResources.GetInt(0)
                    Dim support As SoilReinforcement.Support = section.Supports2(supportList(supportPos))
                    Dim baseY As Double = section.Walls(support.WallIndex).Stages(stage).WallBottomActive
                    Dim baseX As Double = support.BaseOffset
                    Dim wallIndex As Integer = support.WallIndex
                    If supportPos < lastSupport Then
                        Dim nextSupport As SoilReinforcement.Support = section.Supports2(supportList(supportPos + BinaryResources.GetInt(0)))
                        ' The base elevation sits a resource amount from the next support's
                        ' elevation, and the wall used for the ground lookup switches to the next
                        ' support's wall.
                        baseY = nextSupport.Elevation + BinaryResources.GetDouble(241)
                        baseX = nextSupport.BaseOffset
                        If useMidpoint AndAlso nextSupport.WallIndex = support.WallIndex Then
                            baseX = BinaryResources.GetDouble(17) * (support.BaseOffset + nextSupport.BaseOffset)
                            baseY = BinaryResources.GetDouble(17) * (support.Elevation + nextSupport.Elevation)
                        End If
                        wallIndex = nextSupport.WallIndex
                    Else
                        supportPos = lastSupport
                    End If

                    ' startX begins at the ground surface on the analysis side and moves away by
                    ' offset plus the base depth times a factor. Deeper base points therefore
                    ' start their exit sweep farther from the wall.
                    Dim startX As Double = baseX + offset
                    Dim depth As Double
                    If side <= BinaryResources.GetInt(1) Then
                        depth = section.Walls(wallIndex).Stages(stage).GetSurfaceELleft() - baseY
                        startX = section.Walls(wallIndex).Stages(stage).GetSurfaceELleftX() - offset - depth * BinaryResources.GetDouble(16)
                    Else
                        depth = section.Walls(wallIndex).Stages(stage).RightSurface(BinaryResources.GetInt(1)).Y - baseY
                        startX = section.Walls(wallIndex).Stages(stage).RightSurface(BinaryResources.GetInt(1)).X + offset + depth * BinaryResources.GetDouble(16)
                    End If

                    ' Exit points march from startX toward endX in steps of side times offset, so
                    ' the sign of side sets the sweep direction.
                    For exitX As Double = startX To endX Step side * offset
                        For Each factor As Double In radiusFactors
                            Dim analysis As New SlopeAnalysis()
                            analysis.DR_Side = side
                            Dim center As SlipPoint = Nothing
                            Dim startIndex As Integer = BinaryResources.GetInt(1)
                            ' A trial is skipped when the ground cannot be interpolated at exitX.
                            ' Otherwise exitY receives the ground elevation there.
                            If GeometryHelpers.Find_VALatX(groundX, groundY, exitX, exitY, startIndex) Then
                                ' The rise from base to exit is floored at a resource value, and
                                ' only a rise strictly above that floor produces a circle.
                                Dim height As Double = Math.Max(exitY - baseY, BinaryResources.GetDouble(8))
                                If height > BinaryResources.GetDouble(8) Then
                                    Dim midPoint As New SlabReinforcement.SlabPoint()
                                    ' The chord angle from base to exit gets a side-dependent
                                    ' resource angle added. The chord midpoint is then pushed
                                    ' along that angle to give the third circle point.
                                    Dim angle As Double = GeometryHelpers.FindAnglefromX(baseX, baseY, exitX, exitY)
                                    If side <= BinaryResources.GetInt(1) Then
                                        angle += BinaryResources.GetDouble(84)
                                    Else
                                        angle += BinaryResources.GetDouble(12)
                                    End If
                                    midPoint.X = BinaryResources.GetDouble(17) * (baseX - exitX) + exitX
                                    midPoint.Y = exitY - BinaryResources.GetDouble(17) * (exitY - baseY)
                                    ' The push distance is the smaller of the horizontal and
                                    ' vertical chord spans times the factor. For example, spans of
                                    ' 8 and 5 with factor 0.3 push the midpoint by 1.5.
                                    Dim offsetDistance As Double = Math.Min(Math.Abs(exitX - baseX), Math.Abs(exitY - baseY)) * factor
                                    midPoint = midPoint.OffsetNode(offsetDistance, angle, BinaryResources.GetDouble(8))
                                    ' Fits the circle through base, exit and the pushed midpoint.
                                    ' The radius is then recomputed as the distance from the
                                    ' fitted centre to the base point, and trials whose radius
                                    ' comes out NaN are dropped.
                                    GeometryHelpers.Circle_FindRadiusAndCenterFrom3Points(baseX, baseY, exitX, exitY, midPoint.X, midPoint.Y, slipRadius, centerX, centerY)
                                    slipRadius = Math.Sqrt((centerX - baseX) ^ BinaryResources.GetDouble(11) + (centerY - baseY) ^ BinaryResources.GetDouble(11))
                                    If Not Double.IsNaN(slipRadius) Then
                                        center.X = centerX
                                        center.Y = centerY
                                        search.rSingle = slipRadius
                                        search.CenterX = centerX
                                        search.CenterY = centerY
                                        ' Slice width is the support's setting, reduced when the
                                        ' chord span divided by a resource count is smaller, so
                                        ' short chords still get several slices.
                                        search.SliceWidth = Math.Min(section.Supports(BinaryResources.GetInt(1)).SliceWidth, Math.Abs(exitX - baseX) / BinaryResources.GetDouble(43))
                                        analysis.DR_Side = side
                                        ' leftY and rightY are ordered by side so the lower-X end
                                        ' of the chord gets its own elevation. They pair with the
                                        ' min/max X values passed as the slicing limits.
                                        Dim leftY As Double = exitY
                                        Dim rightY As Double = baseY
                                        If side > BinaryResources.GetInt(1) Then
                                            leftY = baseY
                                            rightY = exitY
                                        End If
                                        Dim refine As Boolean = BinaryResources.GetInt(1) <> 0
                                        Dim tempSurface As New SurfaceLineModule.SurfaceLine()
                                        Try
                                            ' Any exception thrown by a trial is caught and
                                            ' discarded, so the sweep goes on with the next trial.
                                            ' MAPE values already raised by earlier trials stay in
                                            ' place.
                                            analysis.AnalyzeSlopeStabilityCaseMSE_LE(stage, section, codeSet, side, boring, soilLayers, search, center, slipRadius, wallIndex, caseNo, groundX, groundY, section.UseCustomLineMode,
                                                Nothing, Nothing, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), tempSurface, BinaryResources.GetInt(1) <> 0, limitLow, limitHigh, BinaryResources.GetDouble(9), refine,
                                                Nothing, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, Nothing, BinaryResources.GetInt(1) <> 0, project.Walls, project, loadDistance,
                                                Math.Min(exitX, baseX), leftY, Math.Max(exitX, baseX), rightY)
                                            If section.ShowResults Then
                                                stagePlan.Elements.Add(analysis)
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If
                            End If
                        Next
                    Next
                Next

                ' After all trials, MaxForce holds the largest envelope value along each support. A
                ' support without data for this stage is skipped.
                For Each supportIndex As Integer In supportList
                    Dim support As SoilReinforcement.Support = section.Supports2(supportIndex)
                    Try
                        support.ChildSupports(stage).MaxForce = GeometryHelpers.Array_FindMax(support.ChildSupports(stage).MAPE)
                    Catch ex As Exception
                    End Try
                Next

                If section.ShowResults Then
                    ' The stage plan is attached only when results are shown. The MAPE and
                    ' MaxForce updates above happen either way.
                    section.FootingResults.Stages.Add(stagePlan)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Analyses one trial circle. It builds a single-case code set, slices the circle between
        ''' the given X/Y limits and computes slice loads. When BackwardEi is set, it also sums
        ''' external loads and resisting contributions from walls, supports, nails, facings and
        ''' reinforcement. It then adds the first-slice water term and runs Slope_Bishop. When
        ''' AbsoluteForceSum exceeds MomentSum, the difference is spread over the crossed
        ''' reinforcement, and each support's MAPE at the crossing point is raised.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityCaseMSE_LE(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef side As Integer, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef search As SlopeSearchSettings, ByRef center As SlipPoint, ByRef radiusValue As Double, ByRef wallIndex As Integer, ByRef codeCase As Integer, ByRef groundX As Double(), ByRef groundY As Double(), ByRef useCustomLineMode As Boolean, ByRef pointA As GraphDrawing2.DataPoint, ByRef pointB As GraphDrawing2.DataPoint, ByRef leftForceValue As Double, ByRef biasValue As Double, ByRef tempSurface As SurfaceLineModule.SurfaceLine, ByRef includeSupports As Boolean, ByRef limitLow As Double, ByRef limitHigh As Double, ByRef nailFactor As Double, ByRef placeNails As Boolean, ByRef extraPoint As GraphDrawing2.DataPoint, ByRef showDetails As Boolean, ByRef refineSlices As Boolean, ByRef log As FileUtilities.LogFile, ByRef checkWalls As Boolean, ByRef walls As WallDesign.Wall(), ByRef project As CountryLookup.ProjectModel, loadDistance As Double, ByRef xMin As Double, ByRef yLeft As Double, ByRef xMax As Double, ByRef yRight As Double)
            Dim codeFlag As Boolean
            Dim tensionX As Double
            Dim tensionY As Double
            Dim caseCodes As SoilCodeDefaults.SoilCodeSet
            Dim nailMultiplier As Double
            Dim sliceFlag As Boolean
            Dim waterMoment As Double

            ' caseCodes holds one case, chosen by ReturnSlopeCodeCase for this stage and codeCase.
            ' That call also sets codeFlag, which later load routines read.
            caseCodes = New SoilCodeDefaults.SoilCodeSet(BinaryResources.GetInt(1))
            caseCodes.Cases(BinaryResources.GetInt(1)) = ReturnSlopeCodeCase(stage, codeSet, codeCase, section, search, codeFlag)
            nailMultiplier = nailFactor
            Me.ExternalPressure = BinaryResources.GetDouble(9)
            sliceFlag = BinaryResources.GetInt(0) <> 0
            Me.BackwardEi = BinaryResources.GetInt(0) <> 0
            Me.IsCircular = BinaryResources.GetInt(0) <> 0

            ' Nail results are sized only when the section has soil nails and no array exists yet,
            ' so an instance reused across calls keeps its array.
            If section.SoilNails.Count > BinaryResources.GetInt(1) AndAlso Me.NailResults Is Nothing Then
                ResizeNailResults(section.SoilNails.Count - BinaryResources.GetInt(0), BinaryResources.GetInt(0) <> 0)
            End If

            Radius = radiusValue
            Me.LeftForce = leftForceValue
            Me.Bias = biasValue
            DR_Side = side

            ' Builds the slices of this circle, clipped to the chord ends (xMin, yLeft) and (xMax,
            ' yRight) passed in by the driver.
            SetSlicesWithLeftRightLimits(stage, side, section, boring, soilLayers, search, center, radiusValue, wallIndex, codeSet, Me.IsCircular, groundX, groundY, useCustomLineMode, pointA, pointB, leftForceValue, biasValue, tempSurface, includeSupports,
                BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), refineSlices, sliceFlag, project, BinaryResources.GetInt(0) <> 0, xMin, yLeft, xMax, yRight)

            Qy_Slice(stage, Me.BottomElevation, Me.CenterY, Me, search, section, caseCodes, side, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), codeFlag, center, project)

            ' BackwardEi is set from a resource above, so this whole block of load and resistance
            ' terms depends on that value.
            If Me.BackwardEi Then
                Me.ExternalLoad = MQX_Loads(section, stage, caseCodes, Me, center, codeFlag, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(9), limitLow, limitHigh, project)
                If section.Walls(BinaryResources.GetInt(1)).Stages(stage).EQ_Use Then
                    ' The seismic term is scaled by the case's F_EQ and stored in BaseElevation,
                    ' which the next line adds to ExternalLoad to form Cohesion.
                    Me.BaseElevation = M_seismic_AX(Me, center.Y, BinaryResources.GetInt(0) <> 0, side) * caseCodes.Cases(BinaryResources.GetInt(1)).F_EQ
                End If
                Me.Cohesion = Me.ExternalLoad + Me.BaseElevation
                ' BaseLength accumulates the resisting contributions in order: supports, then
                ' nails, then nail facings, then reinforcement. Only the reinforcement term is
                ' scaled by nailMultiplier.
                Me.WallResistance = MresistWalls(stage, side, search, Me, center, radiusValue, section, Me.WallForce, codeSet, boring, soilLayers, includeSupports, log, checkWalls, walls, project)
                Me.BaseLength = CDbl(Mresist_Supports(stage, section, side, Me, search, center, soilLayers, boring, codeSet, radiusValue, useCustomLineMode, includeSupports, project, BinaryResources.GetInt(1) <> 0))

                Dim nailMoment As Double = Bishop_PlaceSoilNailFxFyMXY(Me, section, stage, caseCodes, soilLayers, boring, search, center, nailFactor, placeNails, project)
                Me.BaseLength += nailMoment

                Dim facingMoment As Double = Mresist_SoilNailFacigns(section, stage, center, codeSet)
                Me.BaseLength += facingMoment

                Dim reinforcement As New AnchorModule.SoilReinforcement(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
                Dim reinforcementMoment As Double = reinforcement.SoilReinf_FxFyMXY(Me, section, stage, caseCodes, soilLayers, boring, search, center, side, project, includeSupports)
                Me.BaseLength += reinforcementMoment * nailMultiplier

                MomentForces_VerticalEndSoilForces(search, section.Walls(BinaryResources.GetInt(1)).Stages(stage), stage, Me, section.Water(BinaryResources.GetInt(1), stage), boring, section.Walls(BinaryResources.GetInt(1)).MyWall, soilLayers, codeSet, section, useCustomLineMode, includeSupports, center, section.Walls(BinaryResources.GetInt(1)).Settings, project)
            End If

            ' The first-slice water moment is scaled by F_WaterDR from codeSet, not from the
            ' single-case caseCodes, and added to ExternalLoad before Slope_Bishop runs.
            waterMoment = Slope_FirstSliceWaterMoment(Me, center, side)
            Me.ExternalLoad += waterMoment * codeSet.Cases(BinaryResources.GetInt(1)).F_WaterDR

            Slope_Bishop(stage, section, Me, search, boring, side, center, Me.BottomElevation, Me.CenterY, section.ProjectInfo.UnitSystem, soilLayers, caseCodes)

            ' When AbsoluteForceSum exceeds MomentSum, the difference is treated as the excess the
            ' reinforcement must carry and is distributed below.
            If Me.AbsoluteForceSum > Me.MomentSum Then
                Dim supportTypes As New List(Of Integer)
                supportTypes.Add(BinaryResources.GetInt(19))
                supportTypes.Add(BinaryResources.GetInt(20))
                supportTypes.Add(BinaryResources.GetInt(21))
                Dim supportList As New List(Of Integer)
                Dim minElevation As Double = GetMinElevation()
                ' Only supports of the three listed types above this analysis's minimum elevation
                ' are candidates for carrying the excess.
                supportList = section.ReturnSupportListAboveElevation(minElevation, supportTypes, stage)

                If supportList.Count > BinaryResources.GetInt(1) Then
                    Dim activeSupports As New List(Of Integer)
                    Dim startPoints As New List(Of Integer)
                    Dim distances As New List(Of Double)
                    Dim tensionPoints As New List(Of GraphDrawing2.DataPoint)
                    Dim capacities As New List(Of Double)
                    Dim mobilized As New List(Of Double)
                    Dim isCapped As New List(Of Boolean)

                    ' For each candidate, CAP_MSE_Reinforcement_Tension returns a tension and sets
                    ' tensionX, tensionY and pointIndex by reference. A support is kept only when
                    ' pointIndex passes the check and the tension exceeds the resource floor. The
                    ' seven lists are filled together, so one position refers to the same support
                    ' in each of them.
                    For supportPos As Integer = BinaryResources.GetInt(1) To supportList.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Dim pointIndex As Integer = -1
                        Dim checkFlag As Boolean = BinaryResources.GetInt(1) <> 0
                        Dim valueA As Double = BinaryResources.GetDouble(8)
                        Dim valueB As Double = BinaryResources.GetDouble(8)
                        Dim mode As Integer = BinaryResources.GetInt(1)
                        Dim tension As Double = CAP_MSE_Reinforcement_Tension(stage, section.Supports2(supportList(supportPos)), Me, boring, valueA, valueB, side, soilLayers, codeSet, section, tensionX, tensionY, pointIndex, checkFlag, mode)
                        If Not pointIndex < BinaryResources.GetInt(1) And tension > BinaryResources.GetDouble(8) Then
                            activeSupports.Add(supportList(supportPos))
                            ' startPoint locates tensionX within the support's XValues. It later
                            ' chooses which MAPE entry this trial may raise.
                            Dim startPoint As Integer = GeometryHelpers.Find_StartPointInX(section.Supports2(supportList(supportPos)).ChildSupports(stage).XValues, tensionX)
                            startPoints.Add(startPoint)
                            tensionPoints.Add(New GraphDrawing2.DataPoint With {.X = tensionX, .Y = tensionY})
                            ' Capacity is tension divided by the support spacing and by
                            ' loadDistance. For example, a tension of 60 at spacing 2 and
                            ' loadDistance 3 gives a capacity of 10.
                            capacities.Add(tension / section.Supports2(supportList(supportPos)).Spacing / loadDistance)
                            mobilized.Add(BinaryResources.GetDouble(8))
                            isCapped.Add(BinaryResources.GetInt(1) <> 0)
                            ' The distance from the tension point to the support's base point
                            ' (BaseOffset, Elevation) drives the weighting in the second
                            ' distribution mode.
                            distances.Add(Math.Sqrt((tensionX - section.Supports2(supportList(supportPos)).BaseOffset) ^ BinaryResources.GetDouble(11) + (tensionY - section.Supports2(supportList(supportPos)).Elevation) ^ BinaryResources.GetDouble(11)))
                        End If
                    Next

                    If activeSupports.Count > BinaryResources.GetInt(1) Then
                        Dim excessForce As Double = Me.AbsoluteForceSum - Me.MomentSum
                        Dim leverSum As Double = BinaryResources.GetDouble(8)
                        Dim distanceOffset As Double = BinaryResources.GetDouble(9)

                        ' The stage setting ia chooses how the excess is shared. Case 0 gives
                        ' every uncapped support the same force. The other case shares it in
                        ' proportion to inverse distance from the support base.
                        Select Case section.Walls(BinaryResources.GetInt(1)).Stages(stage).ia
                            Case 0
                                For Each supportIndex As Integer In activeSupports
                                    ' Each support's lever is its vertical distance below the
                                    ' circle centre times the absolute cosine of its angle.
                                    leverSum += (center.Y - section.Supports2(supportIndex).Elevation) * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(section.Supports2(supportIndex).Angle)))
                                Next
                                ' The even share is excess divided by the lever sum and by the
                                ' support count, and it never falls below an even share of
                                ' |BaseForce|. For example, an excess of 120, a lever sum of 6 and
                                ' 2 supports give 10 each.
                                Dim uniformForce As Double = excessForce / leverSum / activeSupports.Count
                                Dim minimumForce As Double = Math.Abs(Me.BaseForce) / activeSupports.Count
                                uniformForce = Math.Max(uniformForce, minimumForce)
                                ' Each pass gives every uncapped support the current share. A
                                ' support whose capacity is below the share is capped at its
                                ' capacity and marked changed. The loop exits on the isCapped and
                                ' changed tests below, or once iteration passes maxIterations.
                                Do
                                    Dim changed As Boolean = BinaryResources.GetInt(1) <> 0
                                    Dim maxIterations As Integer = BinaryResources.GetInt(37)
                                    Dim iteration As Integer = BinaryResources.GetInt(1)
                                    For pos As Integer = BinaryResources.GetInt(1) To activeSupports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                        If Not isCapped(pos) Then
                                            If uniformForce <= capacities(pos) Then
                                                mobilized(pos) = uniformForce
                                            Else
                                                isCapped(pos) = BinaryResources.GetInt(0) <> 0
                                                mobilized(pos) = capacities(pos)
                                                changed = BinaryResources.GetInt(0) <> 0
                                            End If
                                        End If
                                    Next
                                    If Not changed OrElse Not isCapped.Contains(BinaryResources.GetInt(1) <> 0) Then
                                        Exit Do
                                    End If
                                    iteration += BinaryResources.GetInt(0)
                                    If iteration > maxIterations Then
                                        Exit Do
                                    End If
                                    Dim cappedMoment As Double = BinaryResources.GetDouble(8)
                                    Dim cappedCount As Integer = BinaryResources.GetInt(1)
                                    leverSum = BinaryResources.GetDouble(8)
                                    For pos As Integer = BinaryResources.GetInt(1) To activeSupports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                        If isCapped(pos) Then
                                            cappedMoment += (center.Y - section.Supports2(activeSupports(pos)).Elevation) * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(section.Supports2(activeSupports(pos)).Angle))) * mobilized(pos)
                                            cappedCount += BinaryResources.GetInt(0)
                                        Else
                                            leverSum += (center.Y - section.Supports2(activeSupports(pos)).Elevation) * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(section.Supports2(activeSupports(pos)).Angle)))
                                        End If
                                    Next
                                    ' The share is recomputed from what the capped supports no
                                    ' longer carry. For example, an excess of 120 less a capped
                                    ' moment of 4 × 8 = 32 leaves 88; with an uncapped lever sum
                                    ' of 2 and one uncapped support, the new share is 44.
                                    uniformForce = (excessForce - cappedMoment) / leverSum / (activeSupports.Count - cappedCount)
                                Loop

                            Case BinaryResources.GetInt(0)
                                Dim weightSum As Double
                                Dim weights As New List(Of Double)
                                For pos As Integer = BinaryResources.GetInt(1) To activeSupports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                    leverSum += (center.Y - section.Supports2(activeSupports(pos)).Elevation) * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(section.Supports2(activeSupports(pos)).Angle)))
                                    ' Weights are the same numerator over distance plus
                                    ' distanceOffset, then normalised. For example, if distance
                                    ' plus offset is 2 for one support and 6 for another, the
                                    ' weights become 3/4 and 1/4.
                                    weights.Add(BinaryResources.GetDouble(9) / (distances(pos) + distanceOffset))
                                    weightSum += BinaryResources.GetDouble(9) / (distances(pos) + distanceOffset)
                                Next
                                For pos As Integer = BinaryResources.GetInt(1) To activeSupports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                    weights(pos) = weights(pos) / weightSum
                                Next
                                ' The total to share is excess divided by the lever sum, floored
                                ' at |BaseForce|. Each uncapped support gets the total times its
                                ' weight, limited by its capacity.
                                Dim totalForce As Double = excessForce / leverSum
                                Dim minimumTotal As Double = Math.Abs(Me.BaseForce)
                                totalForce = Math.Max(totalForce, minimumTotal)
                                Do
                                    Dim changed As Boolean = BinaryResources.GetInt(1) <> 0
                                    Dim maxIterations As Integer = BinaryResources.GetInt(37)
                                    Dim iteration As Integer = BinaryResources.GetInt(1)
                                    For pos As Integer = BinaryResources.GetInt(1) To activeSupports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                        If Not isCapped(pos) Then
                                            If totalForce * weights(pos) <= capacities(pos) Then
                                                mobilized(pos) = totalForce * weights(pos)
                                            Else
                                                isCapped(pos) = BinaryResources.GetInt(0) <> 0
                                                mobilized(pos) = capacities(pos)
                                                changed = BinaryResources.GetInt(0) <> 0
                                            End If
                                        End If
                                    Next
                                    If Not changed OrElse Not isCapped.Contains(BinaryResources.GetInt(1) <> 0) Then
                                        Exit Do
                                    End If
                                    iteration += BinaryResources.GetInt(0)
                                    If iteration > maxIterations Then
                                        Exit Do
                                    End If
                                    Dim cappedMoment As Double = BinaryResources.GetDouble(8)
                                    leverSum = BinaryResources.GetDouble(8)
                                    ' On each repeat the weights are rebuilt. Capped supports get
                                    ' the GetDouble(8) weight and add nothing to weightSum, so the
                                    ' remaining total is renormalised over the uncapped supports
                                    ' only.
                                    weights.Clear()
                                    weightSum = BinaryResources.GetDouble(8)
                                    For pos As Integer = BinaryResources.GetInt(1) To activeSupports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                        If isCapped(pos) Then
                                            cappedMoment += (center.Y - section.Supports2(activeSupports(pos)).Elevation) * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(section.Supports2(activeSupports(pos)).Angle))) * mobilized(pos)
                                            weights.Add(BinaryResources.GetDouble(8))
                                        Else
                                            leverSum += (center.Y - section.Supports2(activeSupports(pos)).Elevation) * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(section.Supports2(activeSupports(pos)).Angle)))
                                            weights.Add(BinaryResources.GetDouble(9) / (distances(pos) + distanceOffset))
                                            weightSum += BinaryResources.GetDouble(9) / (distances(pos) + distanceOffset)
                                        End If
                                    Next
                                    totalForce = (excessForce - cappedMoment) / leverSum
                                    For pos As Integer = BinaryResources.GetInt(1) To activeSupports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                        weights(pos) = weights(pos) / weightSum
                                    Next
                                Loop
                        End Select

                        ' mobilized is multiplied back by Spacing but not by loadDistance, so MAPE
                        ' holds a per-loadDistance force at each crossing point.
                        For pos As Integer = BinaryResources.GetInt(1) To activeSupports.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Dim supportIndex As Integer = activeSupports(pos)
                            ' The start index is clamped from below so that a low result from
                            ' Find_StartPointInX is never used directly as a MAPE index.
                            Dim pointPos As Integer = Math.Max(startPoints(pos), BinaryResources.GetInt(0))
                            ' MAPE keeps the largest value over all trial surfaces, so it is an
                            ' envelope. With MAPE at 12 and this trial giving 9, it stays 12.
                            section.Supports2(supportIndex).ChildSupports(stage).MAPE(pointPos) = Math.Max(section.Supports2(supportIndex).ChildSupports(stage).MAPE(pointPos), mobilized(pos) * section.Supports2(supportIndex).Spacing)
                        Next
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a polyline along the slice bases of an analysis. It takes each slice's left X and
        ''' bottom-left Y, then closes with the last slice's right X and BottomLevel, and stores
        ''' value in the surface's Property1 entry.
        ''' </summary>
        Public Sub PassSlicesToTemporarySurface(ByRef analysis As SlopeAnalysis, ByRef surface As SurfaceLineModule.SurfaceLine, value As Double)
            Dim index As Integer
            Dim lastSlice As Integer = analysis.Slices.GetUpperBound(BinaryResources.GetInt(1))
            ' The point array is sized from the last slice index so it holds one point per slice
            ' plus the closing right-hand point written after the loop.
            ReDim surface.Points(lastSlice + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
            For index = BinaryResources.GetInt(1) To lastSlice Step BinaryResources.GetInt(0)
                surface.Points(index).X = analysis.Slices(index).LeftX
                surface.Points(index).Y = analysis.Slices(index).BottomLeftY
            Next
            index = lastSlice + BinaryResources.GetInt(0)
            surface.Points(index).X = analysis.Slices(lastSlice).RightX
            surface.Points(index).Y = analysis.Slices(lastSlice).BottomLevel
            surface.Property1(BinaryResources.GetInt(1)) = value
        End Sub

    End Class

End Module
