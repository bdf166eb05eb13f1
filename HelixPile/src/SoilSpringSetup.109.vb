Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Calculates the horizontal soil force on a vertical section, by slices or by the equivalent wedge method,
        ''' and returns the elevation of its resultant.
        ''' </summary>
        ''' <param name="pressureType">Type: 0 = At-rest, 1 = Active, 2 = Passive</param>
        ''' <param name="resultantElevation">Elevation of the resultant force</param>
        ''' <param name="verticalForce">Vertical component from the wall friction</param>
        ''' <param name="waterForce">Water force between the two elevations</param>
        ''' <returns>The horizontal force</returns>
        ''' <remarks></remarks>
        Public Shared Function Fhorizontal_VSliceSoilMSE(ByRef pressureType As Integer,
                                              ByRef stage As StageListHelpers.StageSettings,
                                              ByVal stageIndex As Integer, ByRef xWall As Double, ByRef bottomElevation As Double, ByRef topElevation As Double,
                                              ByRef sliceCount As Integer, ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByVal boring As BoringHelpers.Boring, ByRef wall As WallAnalysis.RetainingWall, ByRef geometryMode As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByVal includeWater As Boolean,
                                              ByRef resultantElevation As Double,
                                              ByVal side As Integer, ByRef verticalForce As Double, ByRef surchargeValue As Double, ByRef surchargeMode As Integer, ByRef surchargeFlag As Boolean, ByRef surchargeDepth As Double, ByRef useEquivalentBoring As Boolean, ByRef waterForce As Double, ByRef waterElevation As Double, ByRef solver As WallAnalysis.WallSolver, ByRef project As CountryLookup.ProjectModel, ByVal useDsSoil As Boolean, ByRef accumulatedForce As Double) As Double

            ' direction is set only inside the slice loops, to 1 for side <= 0 and -1 otherwise.
            ' It is handed to every Calculate_SX3D_AtPoint call with the side, so the surcharge is
            ' evaluated on the matching side of the wall.
            Dim direction As Integer
            ' resultForce, verticalSum and momentSum start from the Visual Basic default of 0 for
            ' numeric locals. Each is only added to, one slice at a time.
            Dim resultForce As Double, verticalSum As Double
            Dim surchargeActive As Boolean
            Dim surfaceAngle As Double, momentSum As Double, wedgeForce As Double
            Dim wedgeMessage As String
            ' These arrays are passed to GenerateEquivalentKa_wedge. The force and arm arrays are
            ' then given to RT_FxCalculateMoments to get the wedge moment about bottomElevation.
            Dim wedgeKa() As Double, wedgeForces() As Double, wedgeArms() As Double
            Dim wedgeMoment As Double

            ' The equivalent boring is built at xWall before any soil or water lookup in this
            ' call. When it is used, the condition below always sends control to the wedge method.
            If useEquivalentBoring Then
                'Calculate EqBoreLog if not calculated yet
                section.SurfaceLines(0).GenerateEquivalentBoringAtX(stageIndex, xWall, section, boring, soilLayers, project)
            End If

            '------------------------ Variables
            Dim elevations() As Double = New Double(sliceCount) {}
            ' Every per-boundary array holds sliceCount + 1 entries, indices 0 to sliceCount, so
            ' slice i runs between entries i and i + 1. For example, sliceCount 4 gives 5
            ' boundaries.
            Dim frictionAngles() As Double = New Double(sliceCount) {}
            Dim cohesions() As Double = New Double(sliceCount) {}
            Dim verticalStresses() As Double = New Double(sliceCount) {}
            Dim index As Integer, nextIndex As Integer
            Dim sliceHeight As Double, waterElevationAtWall As Double
            Dim kCoefficients() As Double = New Double(sliceCount) {}
            Dim wallFrictions() As Double = New Double(sliceCount) {}
            Dim layerIndex As Integer
            Dim porePressures() As Double = New Double(sliceCount) {}
            Dim poissonRatios() As Double = New Double(sliceCount) {}
            Dim topPressure As Double, bottomPressure As Double
            ' wallFriction starts at resource constant 8. Each slice resets it to that same
            ' constant and replaces it only when stage.UseWallFRA is set.
            Dim wallFriction As Double = BinaryResources.GetDouble(8)
            Dim cohesionDivisor As Double = BinaryResources.GetDouble(86)
            ' sign sets the direction of the cohesion and surcharge terms. It is -1 for at-rest
            ' and active, and the passive case switches it to 1.
            Dim sign As Integer
            Dim driveFactor As Double
            Dim soil As EarthPressure.SoilLayer2
            Dim angles As List(Of Double)
            Dim centroid As Double, surchargeTop As Double, surchargeBottom As Double
            Dim surchargeForce As Double, sliceForce As Double, wedgeSeed As Double
            Dim wedgeFlag As Boolean
            Dim surchargeSum As Double, surchargeMoment As Double
            Dim upperElevation As Double
            Dim topWater As Double, bottomWater As Double

            ' Cohesion is divided by cohesionDivisor as it is read. geometryMode 1, and any mode
            ' below 1, keep resource constant 86; modes 2 and above use constant 9 over
            ' section.ProjectInfo.Offset, so Offset must be nonzero there.
            Select Case geometryMode
                Case 1
                    cohesionDivisor = BinaryResources.GetDouble(86)
                Case Is >= 2
                    cohesionDivisor = BinaryResources.GetDouble(9) / section.ProjectInfo.Offset
            End Select

            ' Uniform slice height. For example, top 10, bottom 4 and sliceCount 6 give 1 per
            ' slice and boundaries at 10, 9, ..., 4. sliceCount must be at least 1, and the wedge
            ' path's surcharge loop reuses this value.
            sliceHeight = (topElevation - bottomElevation) / sliceCount

            ' This is the water level at the wall for this stage. Each slice passes it to SVE
            ' together with the local pore pressure to get the vertical stress.
            waterElevationAtWall = FlowBoundaryHelpers.Water_EL(stageIndex, options, xWall, wall.X, section.Walls(0).Stages(stageIndex))

            elevations(0) = topElevation
            ' Boundary 0 is topElevation and boundary sliceCount is bottomElevation, so elevations
            ' fall as the index rises. The centroid and moment arithmetic below depends on that
            ' order.
            For index = 0 To sliceCount
                elevations(index) = topElevation - sliceHeight * index
            Next

            '---------------------------------
            sign = -1
            ' driveFactor comes from the first code-set case and is replaced by FS_DriveActive
            ' when UseCustomFS_DriveActive is set. It scales only the earth part of each slice
            ' force; surcharge is added unfactored.
            driveFactor = codeSet.Cases(0).F_DriveEarth
            If codeSet.Cases(0).UseCustomFS_DriveActive Then
                driveFactor = codeSet.Cases(0).FS_DriveActive
            End If

            ' The slice method runs only when no equivalent boring is used, the section has no
            ' soil zones, and SingleStageSurfaceAlpha returns True for the side (True argument for
            ' side <= 0, False otherwise). Every other case jumps to WedgeMethod.
            If (useEquivalentBoring = False) AndAlso section.SoilZones.Count <= 0 Then

                If side <= 0 Then
                    If SingleStageSurfaceAlpha(surfaceAngle, stage, True, xWall) = True Then GoTo SliceMethod
                    GoTo WedgeMethod
                Else
                    If SingleStageSurfaceAlpha(surfaceAngle, stage, False, xWall) = True Then GoTo SliceMethod
                    GoTo WedgeMethod
                End If
SliceMethod:

                ' angles holds one surface slope per boundary, in order. The vertical-friction sum
                ' reads angles(index) and angles(nextIndex) for each slice.
                angles = New List(Of Double)

                ' The two loops differ only in the soil lookup: SoilAt_XYZ_DS when useDsSoil is
                ' set, SoilAt_XYZ otherwise. A change to the water, stress, slope or K steps must
                ' be made in both loops.
                If useDsSoil = True Then
                    For index = 0 To sliceCount

                        soil = UnitConversions.SoilAt_XYZ_DS(stageIndex, xWall, elevations(index), section, boring, soilLayers, codeSet, False, section.UseCustomLineMode, False, False, project.Slabs, project, BinaryResources.GetDouble(8))

                        ' The friction angle is scaled by the ratio of resource constants 10 and
                        ' 90 before it goes to Math.Sin, which takes radians, and to Coulomb_Ka.
                        frictionAngles(index) = soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                        cohesions(index) = soil.Cohesion / cohesionDivisor
                        poissonRatios(index) = soil.PoissonRatio
                        ' Pore pressure at each boundary has two uses. It feeds SVE for the
                        ' vertical stress, and when includeWater is set it is added to the
                        ' pressure diagram that locates each slice's resultant.
                        porePressures(index) = FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, stage, xWall, elevations(index), BinaryResources.GetDouble(8), geometryMode, section.ProjectInfo, section, solver, project)
                        verticalStresses(index) = SurfaceCalculations.SVE(project.Slabs, stageIndex, xWall, elevations(index), waterElevationAtWall, porePressures(index), stage, boring, wall, True, geometryMode, soilLayers, section, False, section.UseCustomLineMode, codeSet, False, project)

                        wallFriction = BinaryResources.GetDouble(8)
                        ' With UseWallFRA, the wall friction follows this boundary's friction
                        ' angle. It is stored per boundary because the vertical-friction sum reads
                        ' it per boundary, while Coulomb_Ka uses the current value.
                        If stage.UseWallFRA Then wallFriction = Return_ActiveWallFrictionDeltaRAD(wall, frictionAngles(index))
                        wallFrictions(index) = wallFriction

                        surfaceAngle = BinaryResources.GetDouble(8)

                        If side <= 0 Then
                            ' The surface slope is sampled from xWall to a point whose horizontal
                            ' distance is the depth below topElevation over resource constant 43.
                            ' That point lies toward smaller x for side <= 0 and larger x
                            ' otherwise.
                            surfaceAngle = SurfaceCalculations.SurfaceAngle_X1X2(stageIndex, xWall, xWall - (topElevation - elevations(index)) / BinaryResources.GetDouble(43), stage, wall, project)
                            direction = 1
                        Else
                            surfaceAngle = SurfaceCalculations.SurfaceAngle_X1X2(stageIndex, xWall, xWall + (topElevation - elevations(index)) / BinaryResources.GetDouble(43), stage, wall, project)
                            direction = -1
                        End If

                        ' Infinite and NaN slopes are replaced with resource constant 8, so they
                        ' never reach Math.Sin, Coulomb_Ka or the vertical sum.
                        If (Double.IsNegativeInfinity(surfaceAngle)) Or (Double.IsPositiveInfinity(surfaceAngle)) Then
                            surfaceAngle = BinaryResources.GetDouble(8)
                        End If

                        If Double.IsNaN(surfaceAngle) Then surfaceAngle = BinaryResources.GetDouble(8)

                        angles.Add(surfaceAngle)

                        Select Case pressureType

                            Case 0
                                'At-Rest(Ko) pressure based on soil layer's each Ko property
                                layerIndex = UnitConversions.LayerAt_XYZ(stageIndex, xWall, elevations(index), stage, boring, wall, section, False, project.Sleeves, project)
                                ' At-rest K is the layer's Ko times (constant 9 + sin of the
                                ' slope). When LayerAt_XYZ returns 0 or less, the entry keeps the
                                ' array default of 0. Cohesion is cleared, so at-rest pressure is
                                ' K times vertical stress only.
                                If layerIndex > 0 Then kCoefficients(index) = boring.Layers(layerIndex).Ko * (BinaryResources.GetDouble(9) + Math.Sin(surfaceAngle))
                                cohesions(index) = BinaryResources.GetDouble(8)

                            ' Active K comes from Coulomb_Ka, using this boundary's friction
                            ' angle, resource constant 12, the sampled slope and the current wall
                            ' friction.
                            Case 1
                                '(1) Coulomb Ka formula
                                kCoefficients(index) = EarthPressure.Coulomb_Ka(frictionAngles(index), BinaryResources.GetDouble(12), surfaceAngle, wallFriction, True, True)

                            ' Passive K is the Rankine ratio built from constant 9 and sin of the
                            ' friction angle; it does not use slope or wall friction. Setting sign
                            ' to 1 makes cohesion add to pressure and flips the surcharge sign.
                            Case 2
                                'Rankine passive
                                kCoefficients(index) = (BinaryResources.GetDouble(9) + Math.Sin(frictionAngles(index))) / (BinaryResources.GetDouble(9) - Math.Sin(frictionAngles(index)))
                                sign = 1

                        End Select
                    Next

                Else

                    For index = 0 To sliceCount

                        ' Same steps as the loop above. Here soil comes from SoilAt_XYZ, which
                        ' takes the stage and wall instead of the DS lookup's arguments.
                        soil = UnitConversions.SoilAt_XYZ(stageIndex, xWall, elevations(index), stage, boring, wall, soilLayers, codeSet, False, section, False, False, False, project.Slabs, project, BinaryResources.GetDouble(8))

                        frictionAngles(index) = soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                        cohesions(index) = soil.Cohesion / cohesionDivisor
                        poissonRatios(index) = soil.PoissonRatio
                        porePressures(index) = FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, stage, xWall, elevations(index), BinaryResources.GetDouble(8), geometryMode, section.ProjectInfo, section, solver, project)
                        verticalStresses(index) = SurfaceCalculations.SVE(project.Slabs, stageIndex, xWall, elevations(index), waterElevationAtWall, porePressures(index), stage, boring, wall, True, geometryMode, soilLayers, section, False, section.UseCustomLineMode, codeSet, False, project)

                        wallFriction = BinaryResources.GetDouble(8)
                        If stage.UseWallFRA Then wallFriction = Return_ActiveWallFrictionDeltaRAD(wall, frictionAngles(index))
                        wallFrictions(index) = wallFriction

                        surfaceAngle = BinaryResources.GetDouble(8)

                        If side <= 0 Then
                            surfaceAngle = SurfaceCalculations.SurfaceAngle_X1X2(stageIndex, xWall, xWall - (topElevation - elevations(index)) / BinaryResources.GetDouble(43), stage, wall, project)
                            direction = 1
                        Else
                            surfaceAngle = SurfaceCalculations.SurfaceAngle_X1X2(stageIndex, xWall, xWall + (topElevation - elevations(index)) / BinaryResources.GetDouble(43), stage, wall, project)
                            direction = -1
                        End If

                        If (Double.IsNegativeInfinity(surfaceAngle)) Or (Double.IsPositiveInfinity(surfaceAngle)) Then
                            surfaceAngle = BinaryResources.GetDouble(8)
                        End If

                        If Double.IsNaN(surfaceAngle) Then surfaceAngle = BinaryResources.GetDouble(8)

                        angles.Add(surfaceAngle)

                        Select Case pressureType

                            Case 0
                                'At-Rest(Ko) pressure based on soil layer's each Ko property
                                layerIndex = UnitConversions.LayerAt_XYZ(stageIndex, xWall, elevations(index), stage, boring, wall, section, False, project.Sleeves, project)
                                If layerIndex > 0 Then kCoefficients(index) = boring.Layers(layerIndex).Ko * (BinaryResources.GetDouble(9) + Math.Sin(surfaceAngle))
                                cohesions(index) = BinaryResources.GetDouble(8)

                            Case 1
                                '(1) Coulomb Ka formula
                                kCoefficients(index) = EarthPressure.Coulomb_Ka(frictionAngles(index), BinaryResources.GetDouble(12), surfaceAngle, wallFriction, True, True)

                            Case 2
                                'Rankine passive
                                kCoefficients(index) = (BinaryResources.GetDouble(9) + Math.Sin(frictionAngles(index))) / (BinaryResources.GetDouble(9) - Math.Sin(frictionAngles(index)))
                                sign = 1

                        End Select
                    Next

                End If

                'Surcharge pressure at the top of the first slice
                index = 0

                ' The top-boundary surcharge is computed once, before the loop. Each slice then
                ' computes only its bottom value and hands it on as the next top, so there are
                ' sliceCount + 1 surcharge calls in all.
                surchargeTop = Calculate_SX3D_AtPoint(stageIndex, project.FoundationElements, project.Footings, section.LineLoads, section.Surcharges, xWall, wall.Y, elevations(index), poissonRatios(index), stage, solver, section,
                        direction, surchargeValue, codeSet, side, surchargeMode, surchargeFlag, surchargeDepth, False, surchargeActive, project, 0)

                ' Negating and multiplying by sign passes the returned value through unchanged for
                ' at-rest and active (sign -1) and negates it for passive (sign 1). The result is
                ' then floored at resource constant 8.
                surchargeTop = Math.Max(-surchargeTop * sign, BinaryResources.GetDouble(8))

                For index = 0 To sliceCount - 1
                    nextIndex = index + 1
                    ' sliceHeight is recomputed from the boundary elevations. It matches the
                    ' uniform height, since the boundaries were laid out from that height.
                    sliceHeight = Math.Abs(elevations(index) - elevations(index + 1))
                    ' Boundary pressure is K·σv + sign·2·c·√K, floored at resource constant 8. For
                    ' example, K 0.33, σv 100 and c 10 with active sign -1 give 33 − 20 × 0.574 ≈
                    ' 21.5. Passive adds the cohesion term instead.
                    topPressure = Math.Max(kCoefficients(index) * verticalStresses(index) + (sign * 2) * cohesions(index) * Math.Sqrt(kCoefficients(index)), BinaryResources.GetDouble(8))
                    bottomPressure = Math.Max(kCoefficients(nextIndex) * verticalStresses(nextIndex) + (sign * 2) * cohesions(index) * Math.Sqrt(kCoefficients(index)), BinaryResources.GetDouble(8))
                    ' accumulatedForce is ByRef and only added to, so it carries a running total
                    ' of the unfactored earth force across calls. This method never resets it.
                    accumulatedForce += sliceHeight * (topPressure + bottomPressure) / BinaryResources.GetDouble(11)
                    ' earthForce is the same slice integral, kept per slice. driveFactor and the
                    ' centroid test apply to it alone.
                    Dim earthForce As Double = sliceHeight * (topPressure + bottomPressure) / BinaryResources.GetDouble(11)

                    topWater = BinaryResources.GetDouble(8)
                    bottomWater = BinaryResources.GetDouble(8)
                    ' Water pressure is used only when includeWater is set. Even then it enters
                    ' only the pressure diagram that sets the centroid, not sliceForce.
                    If includeWater = True Then
                        topWater = porePressures(index)
                        bottomWater = porePressures(nextIndex)
                    End If

                    surchargeBottom = Calculate_SX3D_AtPoint(stageIndex, project.FoundationElements, project.Footings, section.LineLoads, section.Surcharges, xWall, wall.Y, elevations(index + 1), poissonRatios(index + 1), stage, solver, section,
                         direction, surchargeValue, codeSet, side, surchargeMode, surchargeFlag, surchargeDepth, False, surchargeActive, project, 0)

                    surchargeBottom = Math.Max(-surchargeBottom * sign, BinaryResources.GetDouble(8))

                    ' Each boundary adds sin(slope) × earth pressure × tan(wall friction),
                    ' integrated over the slice height like the earth force. It uses pressure
                    ' before surcharge and water are added, and the total leaves through
                    ' verticalForce.
                    verticalSum += (Math.Sin(angles(index)) * topPressure * Math.Tan(wallFrictions(index)) + Math.Sin(angles(nextIndex)) * bottomPressure * Math.Tan(wallFrictions(nextIndex))) * sliceHeight / BinaryResources.GetDouble(11)

                    surchargeForce = sliceHeight * (surchargeTop + surchargeBottom) / BinaryResources.GetDouble(11)
                    ' Only the earth part is factored. For example, earth 10 with driveFactor 1.5
                    ' and surcharge 2 gives a slice force of 17.
                    sliceForce = earthForce * driveFactor + surchargeForce

                    ' Surcharge and water are added after the slice force is fixed. They change
                    ' only the trapezoid that TrapezoidRight_Center uses to place the slice
                    ' resultant.
                    topPressure += surchargeTop + topWater
                    bottomPressure += surchargeBottom + bottomWater

                    centroid = BinaryResources.GetDouble(8)

                    'Centroid of the trapezoid
                    If earthForce <> BinaryResources.GetDouble(8) Then
                        ' elevations(index) − centroid is used as the slice resultant's elevation,
                        ' so the centroid is treated as a depth below the slice top. momentSum
                        ' accumulates force times that elevation.
                        centroid = GeometryHelpers.TrapezoidRight_Center(sliceHeight, topPressure, bottomPressure)
                        momentSum += sliceForce * (elevations(index) - centroid)
                    End If

                    resultForce += sliceForce
                    surchargeTop = surchargeBottom
                Next

                ' The resultant elevation is the force-weighted mean of the slice elevations. For
                ' example, forces of 10 at elevation 8 and 30 at elevation 6 give (80 + 180) / 40
                ' = 6.5.
                If resultForce <> BinaryResources.GetDouble(8) Then
                    resultantElevation = momentSum / resultForce
                Else
                    ' With zero total force there is no moment arm. The elevation is offset from
                    ' topElevation by the section height over resource constant 11, the divisor
                    ' the slice forces use.
                    resultantElevation = topElevation + (topElevation - bottomElevation) / BinaryResources.GetDouble(11)
                End If

                verticalForce = verticalSum

                ' The slice path skips the wedge and its surcharge loop and goes straight to the
                ' water-force step that both paths share.
                GoTo Finish

            End If

WedgeMethod:

            ' wedgeFlag, wedgeSeed and wedgeLabel are inputs to GenerateEquivalentKa_wedge, which
            ' returns the total wedge force.
            wedgeFlag = True
            wedgeSeed = BinaryResources.GetDouble(8)
            Dim wedgeLabel As String

            ' If either wedge call throws, the exception is discarded. The code continues with
            ' wedgeForce and wedgeMoment as they stood (0 if never assigned) and
            ' resultantElevation as it was before this block.
            Try

                wedgeLabel = TextDecoder.Decode("", 60577)
                wedgeForce = WallStressCalculator.GenerateEquivalentKa_wedge(stageIndex, section, wedgeSeed, wedgeKa, wedgeForces, wedgeArms,
                    xWall, bottomElevation, sliceCount, boring, soilLayers, codeSet, side, verticalForce, surchargeMode, surchargeFlag,
                      surchargeDepth, useEquivalentBoring, waterForce, waterElevation, wedgeFlag, wedgeMessage, wedgeLabel, project)

                wedgeMoment = WallStressCalculator.RT_FxCalculateMoments(bottomElevation, wedgeForces, wedgeArms)

                resultantElevation = bottomElevation
                ' The resultant moves above the base by moment over force only when both are
                ' positive; otherwise it stays at bottomElevation. For example, moment 40 and
                ' force 20 place it 2 above bottomElevation.
                If (wedgeMoment > BinaryResources.GetDouble(8)) And (wedgeForce > BinaryResources.GetDouble(8)) Then resultantElevation = bottomElevation + wedgeMoment / wedgeForce

            Catch ex As Exception

            End Try

            ' Surcharge is integrated over the same uniform slices and added to the wedge force
            ' without any drive factor.
            resultForce = wedgeForce
            ' The surcharge totals start from resource constant 8 before accumulating.
            surchargeSum = BinaryResources.GetDouble(8)
            surchargeMoment = BinaryResources.GetDouble(8)

            'Surcharge pressures added to the wedge force
            index = 0

            ' Surcharge uses the same top-then-bottom chaining as the slice path, so each boundary
            ' is evaluated once.
            surchargeTop = Calculate_SX3D_AtPoint(stageIndex, project.FoundationElements, project.Footings, section.LineLoads, section.Surcharges, xWall, wall.Y, elevations(index), poissonRatios(index), stage, solver, section,
                    direction, surchargeValue, codeSet, side, surchargeMode, surchargeFlag, surchargeDepth, False, surchargeActive, project, 0)

            surchargeTop = Math.Max(-surchargeTop * sign, BinaryResources.GetDouble(8))

            For index = 0 To sliceCount - 1

                surchargeBottom = Calculate_SX3D_AtPoint(stageIndex, project.FoundationElements, project.Footings, section.LineLoads, section.Surcharges, xWall, wall.Y, elevations(index + 1), poissonRatios(index + 1), stage, solver, section,
                        direction, surchargeValue, codeSet, side, surchargeMode, surchargeFlag, surchargeDepth, False, surchargeActive, project, 0)

                surchargeBottom = Math.Max(-surchargeBottom * sign, BinaryResources.GetDouble(8))

                ' This slice force uses the uniform sliceHeight computed at the start of the
                ' method.
                surchargeForce = sliceHeight * (surchargeTop + surchargeBottom) / BinaryResources.GetDouble(11)
                sliceForce = surchargeForce

                centroid = BinaryResources.GetDouble(8)

                If surchargeForce <> BinaryResources.GetDouble(8) Then
                    centroid = GeometryHelpers.TrapezoidRight_Center(sliceHeight, surchargeTop, surchargeBottom)
                    ' Surcharge moments are taken about bottomElevation by subtracting it from the
                    ' slice resultant's elevation. This puts them on the same base as wedgeMoment,
                    ' so the two can be summed.
                    surchargeMoment += sliceForce * (elevations(index) - centroid - bottomElevation)
                End If

                surchargeSum += sliceForce
                surchargeTop = surchargeBottom
            Next

            ' The combined resultant is (wedge moment + surcharge moment) / (wedge force +
            ' surcharge force) above bottomElevation. For example, wedge 20 with moment 40 and
            ' surcharge 5 with moment 15 give 55 / 25 = 2.2. With no surcharge the wedge-only
            ' elevation stands.
            If surchargeSum <> BinaryResources.GetDouble(8) Then
                resultantElevation = (wedgeMoment + surchargeMoment) / (resultForce + surchargeSum) + bottomElevation
                resultForce += surchargeSum
            End If

' Both paths end here. waterForce is set for the span from bottomElevation up to topElevation,
' with waterElevation passed along to Water_between_two_points.
Finish:
            upperElevation = topElevation
            waterForce = FlowBoundaryHelpers.Water_between_two_points(section, stageIndex, xWall, bottomElevation, upperElevation, waterElevation)

            ' The returned force is soil plus surcharge only. Water is reported separately through
            ' waterForce.
            Return resultForce

        End Function


        ''' <summary>
        ''' Chooses between two sets of spring results. It compares cos(support.Angle), converted
        ''' with ToRadians, against resource constant 8. Above it, the at-rest modulus and the
        ''' active-spring e are used; otherwise the Ra result and the passive-spring e.
        ''' </summary>
        Public Shared Sub MSE_SetSupportKoV1svb(ByRef solver As WallAnalysis.WallSolver, ByRef node As Integer, ByRef support As SoilReinforcement.Support, ByRef stage As Integer,
                           ByRef reaction As Double, ByRef subgradeModulus As Double, ByRef reductionFactor As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder)

            If Math.Cos(GeometryHelpers.ToRadians(support.Angle)) > BinaryResources.GetDouble(8) Then

                ' reaction is the modulus times the full support length (Lfix + Lfree) times
                ' |cos(angle)|. For example, modulus 50, lengths 3 and 2 and an angle of 60° give
                ' 50 × 5 × 0.5 = 125.
                reaction = solver.AtRestV(stage, node) * (support.Lfix + support.Lfree) * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(support.Angle)))
                subgradeModulus = solver.AtRestV(stage, node)
                ' reductionFactor is resource constant 9 minus the sine of the node's e value.
                ' Here e comes from the active springs; the other branch uses the passive springs.
                reductionFactor = BinaryResources.GetDouble(9) - Math.Sin(solver.ActiveSpringsB(stage).e(node))

            Else

                reaction = solver.ResultsRa(stage, node) * (support.Lfix + support.Lfree) * Math.Abs(Math.Cos(GeometryHelpers.ToRadians(support.Angle)))
                subgradeModulus = solver.ResultsRa(stage, node)
                reductionFactor = BinaryResources.GetDouble(9) - Math.Sin(solver.PassiveSpringsB(stage).e(node))

            End If


            ' Formula lines are written only when a builder is supplied. The modulus is rounded to
            ' info.Style + 1 decimals, and the reaction and factor to 3.
            If builder IsNot Nothing Then

                builder.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, "Kv", Math.Round(subgradeModulus, info.Style + 1), "Coef Vertical Subgreade Reaction (ksi/ft or t/m3)")

                builder.Add_TwoParameterMultiply(TextDecoder.Decode("", 57825), "Tr =", GeometryHelpers.ConfigTextFour, "Kv", "*" & GeometryHelpers.ConfigTextSeven & "*", "", Math.Round(reaction, 3), info.Pigment)
                builder.Add_TwoParameterSubtract(TextDecoder.Decode("", 61021), TextDecoder.Decode("", 57852), TextDecoder.Decode("", 62551), "Tr", " (1-" & GeometryHelpers.ConfigTextTwo & "er) = ", "", Math.Round(reductionFactor, 3), TextDecoder.Decode("", 60116))

            End If

        End Sub

        ''' <summary>
        ''' Returns the factored horizontal line load for loadIndex that acts between topNode and
        ''' bottomNode, as an Object. The early exits return an Integer 0 and the other exits a
        ''' Double, so callers convert the result. Optional tapers scale the load linearly near the
        ''' upper and lower limits.
        ''' </summary>
        Public Shared Function DetermineLineLoadOnMSEreinf(ByRef loadIndex As Integer, ByRef lineLoad As LineLoads.LineLoad, ByRef stageIndex As Integer, ByRef stage As StageListHelpers.StageSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef loadCaseIndex As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef combinationIndex As Integer, ByRef useFactor As Boolean, ByRef factorValue As Double, ByRef caseLabel As String, ByRef factorLabel As String, ByRef solver As WallAnalysis.WallSolver, ByRef topNode As Integer, ByRef bottomNode As Integer, ByRef lowerElevation As Double, ByVal taperUpper As Boolean, ByVal upperElevation As Double, ByVal taperLower As Boolean, ByVal lowerLimit As Double) As Object
            Dim loadElevation As Double

            ' These early exits return 0 before the load factor is looked up. They catch loads at
            ' or above the top node's elevation, below the bottom node's, or with Px equal to
            ' resource constant 8.
            If lineLoad.ZPositions(loadIndex) >= solver.RES.EL(topNode) Then Return 0

            If lineLoad.ZPositions(loadIndex) < solver.RES.EL(bottomNode) Then Return 0

            If lineLoad.PxLoads(loadIndex) = BinaryResources.GetDouble(8) Then Return 0

            loadElevation = lineLoad.ZPositions(loadIndex)

            ' LoadFactor_LineLoad gets the case and factor labels and flags by reference. Px is
            ' multiplied by the factor it returns.
            Dim factor As Double = FootingLoadFactors.LoadFactor_LineLoad(loadIndex, lineLoad, stageIndex, section, stage, codeSet, combinationIndex, caseLabel, loadCaseIndex, useFactor, factorValue, factorLabel)
            Dim factoredLoad As Double = lineLoad.PxLoads(loadIndex) * factor

            Dim topLimit As Double = solver.RES.EL(topNode)

            ' Without the upper taper, the full load applies from lowerElevation up to the top
            ' node; the early exit already keeps loads below that node.
            If Not taperUpper Then

                If loadElevation <= topLimit And loadElevation >= lowerElevation Then

                    Return factoredLoad

                End If

            Else

                ' With the upper taper, the load falls linearly from full at lowerElevation to
                ' nothing at upperElevation. For example, upper 10, lower 6 and a load at 8 give
                ' half the factored load.
                If loadElevation <= upperElevation And loadElevation >= lowerElevation Then

                    Return factoredLoad * (upperElevation - loadElevation) / (upperElevation - lowerElevation)

                End If

            End If

            ' With the lower taper, loads between lowerLimit and lowerElevation are scaled by (z −
            ' lowerLimit) / (upperElevation − lowerLimit). For example, lowerLimit 2,
            ' upperElevation 10 and a load at 4 give a quarter of the factored load.
            If taperLower Then

                If loadElevation <= lowerElevation And loadElevation >= lowerLimit Then
                    Return factoredLoad * (loadElevation - lowerLimit) / (upperElevation - lowerLimit)
                End If
            End If

            ' Loads that fall in no range above get the full factored load, for example those
            ' below lowerElevation when there is no lower taper.
            Return factoredLoad


        End Function
        ''' <summary>
        ''' Pullout capacity Tmax of a reinforcement layer from the undrained strength and the frictional strength.
        ''' </summary>
        ''' <param name="undrainedStrength">Su, undrained shear strength</param>
        ''' <param name="frictionStrength">Frictional strength</param>
        ''' <param name="depth">D, depth of the reinforcement layer</param>
        ''' <param name="tributarySpacing">Tributary spacing of the reinforcement layer</param>
        ''' <param name="coverageFactor">Coverage factor</param>
        ''' <param name="interfaceFactor">Interface shear factor</param>
        ''' <param name="deltaZo">Vertical span of the reinforcement</param>
        ''' <param name="deltaZ">Vertical span divisor</param>
        Public Shared Function MSE_Tmax_StiffnessSimple(ByRef undrainedStrength As Double, ByRef frictionStrength As Double, ByRef depth As Double, ByRef tributarySpacing As Double, ByRef coverageFactor As Double, ByRef interfaceFactor As Double, ByRef deltaZo As Double, ByRef deltaZ As Double, ByRef builder As FormulaFormatting.FractionBuilder, Optional lengthFactor As Double = 1) As Double

            ' Tmax = coverage × (Su·D + Fc·ΔZo/ΔZ) × spacing × interface × lengthFactor, and
            ' deltaZ must be nonzero. For example, Su 2, D 3, Fc 4, ΔZo 1, ΔZ 2, coverage 0.8,
            ' spacing 1.5, interface 0.9 and lengthFactor 1 give 8 × 0.8 × 1.5 × 0.9 = 8.64.
            MSE_Tmax_StiffnessSimple = coverageFactor * (undrainedStrength * depth + (frictionStrength * deltaZo / deltaZ)) * tributarySpacing * interfaceFactor * lengthFactor
            ' The formula line reads the value already assigned to the function name, rounded to 3
            ' decimals. It is written only when a builder is given.
            If builder IsNot Nothing Then builder.Add_SimpleEqual(TextDecoder.Decode("", 61779), TextDecoder.Decode("", 62604), "T1max = (" & GeometryHelpers.ConfigTextFour & "Su*D+ Fc *" & GeometryHelpers.ConfigTextFour & "* Delta Zo/" & GeometryHelpers.ConfigTextTwo & "Deltaz" & GeometryHelpers.ConfigTextTwo & " )" & Math.Round(MSE_Tmax_StiffnessSimple, 3), TextDecoder.Decode("", 59379))
        End Function

        ''' <summary>
        ''' Pullout capacity Tmax of a reinforcement layer, with additional factors.
        ''' </summary>
        ''' <param name="undrainedStrength">Su, undrained shear strength</param>
        ''' <param name="frictionStrength">Frictional strength</param>
        ''' <param name="depth">D, depth of the reinforcement layer</param>
        ''' <param name="tributarySpacing">Tributary spacing of the reinforcement layer</param>
        ''' <param name="coverageFactor">Coverage factor</param>
        ''' <param name="interfaceFactor">Interface shear factor</param>
        ''' <param name="deltaVo">Vertical span of the reinforcement</param>
        ''' <param name="deltaZ">Vertical span divisor</param>
        ''' <param name="builder"></param>
        ''' <param name="lengthFactor">optional length factor</param>
        ''' <param name="secondFactor"></param>
        ''' <param name="thirdFactor"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function MSE_Tmax_StiffnessSimpleExtended(ByRef undrainedStrength As Double, ByRef frictionStrength As Double, ByRef depth As Double, ByRef tributarySpacing As Double, ByRef coverageFactor As Double, ByRef interfaceFactor As Double, ByRef deltaVo As Double, ByRef deltaZ As Double, ByRef builder As FormulaFormatting.FractionBuilder, Optional lengthFactor As Double = 1, Optional secondFactor As Double = 1, Optional thirdFactor As Double = 1) As Double


            ' This is the same product as MSE_Tmax_StiffnessSimple, with deltaVo in place of ΔZo
            ' and two extra multipliers. With secondFactor and thirdFactor left at 1 the results
            ' match; a secondFactor of 0.5 turns the 8.64 example into 4.32.
            MSE_Tmax_StiffnessSimpleExtended = coverageFactor * (undrainedStrength * depth + (frictionStrength * deltaVo / deltaZ)) * tributarySpacing * interfaceFactor * lengthFactor * secondFactor * thirdFactor

            ' As in the simple version, the rounded result goes to the builder only when one is
            ' passed.
            If builder IsNot Nothing Then

                builder.Add_SimpleEqual(TextDecoder.Decode("", 61083), TextDecoder.Decode("", 60859), "T1max = (" & GeometryHelpers.ConfigTextFour & "Su*D+ Fc *" & GeometryHelpers.ConfigTextFour & "* Delta " & GeometryHelpers.ConfigTextTwo & "Vo " & GeometryHelpers.ConfigTextTwo & "/ " & GeometryHelpers.ConfigTextTwo & "Deltaz " & GeometryHelpers.ConfigTextTwo & " )" & Math.Round(MSE_Tmax_StiffnessSimpleExtended, 3), TextDecoder.Decode("", 60000))

            End If
        End Function
    End Class

End Module
