Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Computes a bearing capacity for a footing of the given width whose base sits at
        ''' baseElevation. The embedment and surcharge are taken at xSurface, the soil strengths are
        ''' sampled below the base at xBase, and all of these go into the footing equation. The
        ''' function works on a private copy of the boring, so generating equivalent borings never
        ''' alters the caller's boring. It returns the footing equation's result as an Object, or a
        ''' resource constant when the embedment is too small.
        ''' </summary>
        Public Shared Function RT_Line_BearingCapacity_qU(ByVal stage As Integer, ByRef xBase As Double, ByRef width As Double, ByRef baseElevation As Double,
                                                          ByVal xSurface As Double,
                                                          ByRef wall As WallAnalysis.RetainingWall, ByRef rtLine As SectionGeometry.RtLine, ByVal loadInclination As Double,
                                                          ByRef stageSettings As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions,
                                                          ByRef soils As List(Of EarthPressure.SoilLayer2),
                                                          ByRef boring As BoringHelpers.Boring, ByRef codeSet As SoilCodeDefaults.SoilCodeSet,
                                                          ByRef section As SummaryTableBuilder.DesignSection, ByRef useEquivalentBoring As Boolean,
                                                          ByRef capacityInput As Double, ByRef capacityResult1 As Double,
                                                          ByRef capacityResult2 As Double, ByRef capacityResult3 As Double,
                                                          ByRef formula As FormulaFormatting.FractionBuilder, ByRef project As CountryLookup.ProjectModel) As Object

            ' The copy is the only boring that GenerateEquivalentBoringAtX writes into. Every
            ' later stress and soil lookup reads this copy, not the argument.
            Dim boringCopy As New BoringHelpers.Boring(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
            boring.CopyTo(boringCopy, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))

            ' Read once here, then used to pick how cohesion is converted before it is averaged.
            Dim unitSystem As Integer = section.ProjectInfo.UnitSystem

            Dim widthTerm, surchargeStress As Double
            Dim embedment As Double
            Dim stressGradient As Double
            Dim sampleCount As Double
            Dim frictionSum As Double
            Dim cohesionSum As Double
            Dim soil As EarthPressure.SoilLayer2
            Dim surfaceY As Double
            Dim sampleElevation As Double
            Dim cotPhiTerm As Double

            ' This scaled width is passed to the footing equation as its width term. The unscaled
            ' width still sets the sampling depth and the stress gradient.
            widthTerm = BinaryResources.GetDouble(85) * width

            If useEquivalentBoring = True Then
                ' The equivalent boring is built at xSurface first, so the surface elevation and
                ' base surcharge below are evaluated against the soil column at that x.
                section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stage, xSurface, section, boringCopy, soils, project)
            End If

            ' Embedment is the ground surface height above the base. For example, a surface at
            ' 12.0 and a base at 10.5 give 1.5.
            surfaceY = SurfaceCalculations.Y_SurfaceGeneral(stage, xSurface, section, project)
            surchargeStress = SurfaceCalculations.SVE_QUICK(stage, xSurface, baseElevation, boringCopy, soils, section, CBool(BinaryResources.GetInt(0)), codeSet, project)
            embedment = surfaceY - baseElevation
            ' The value is rounded before the comparison, so float noise in a near-zero embedment
            ' cannot decide the early exit.
            embedment = Math.Round(embedment, BinaryResources.GetInt(21))
            ' A shallow base skips the strength sampling and the footing equation entirely, and
            ' returns the same constant it is compared against.
            If embedment < BinaryResources.GetDouble(8) Then
                RT_Line_BearingCapacity_qU = BinaryResources.GetDouble(8)
                Exit Function
            End If

            ' The gradient is the rise in vertical stress from the base down one width, divided by
            ' that width. For example, 100 at the base and 130 at width 2 below give 15 per unit
            ' depth. A zero width makes this division non-finite in Double arithmetic.
            stressGradient = (SurfaceCalculations.SVE_QUICK(stage, xSurface, baseElevation - width, boringCopy, soils, section, CBool(BinaryResources.GetInt(0)), codeSet, project) - surchargeStress) / width
            sampleCount = BinaryResources.GetDouble(97)
            soil = New EarthPressure.SoilLayer2(CBool(BinaryResources.GetInt(1)))

            If useEquivalentBoring = True Then
                ' The boring is regenerated at xBase only after the surface-based values are
                ' taken. If these steps were swapped, the surcharge would be read from the wrong
                ' soil column.
                section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stage, xBase, section, boringCopy, soils, project)
            End If

            ' This sample, offset below the base, is added to the same sums as the loop samples.
            ' Both are averaged together further down.
            sampleElevation = baseElevation - BinaryResources.GetDouble(240)
            soil = UnitConversions.SoilAt_XYZ(stage, xBase, sampleElevation, stageSettings, boringCopy, wall, soils, codeSet, CBool(BinaryResources.GetInt(1)), section,
                                              CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), project.Slabs, project, BinaryResources.GetDouble(8))
            frictionSum += soil.FrictionAngle
            cohesionSum += soil.Cohesion

            For sampleIndex As Integer = BinaryResources.GetInt(0) To CInt(sampleCount) Step BinaryResources.GetInt(0)
                ' The sample depth moves linearly through one width below the base. For example,
                ' base 10, width 2, sampleCount 4 and sampleIndex 2 give an elevation of 9.
                sampleElevation = baseElevation - width * sampleIndex / sampleCount
                soil = UnitConversions.SoilAt_XYZ(stage, xBase, sampleElevation, stageSettings, boringCopy, wall, soils, codeSet, CBool(BinaryResources.GetInt(1)), section,
                                                  CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), project.Slabs, project, BinaryResources.GetDouble(8))
                frictionSum += soil.FrictionAngle
                cohesionSum += soil.Cohesion
            Next

            ' Cohesion is converted by unit system before averaging: it is divided by a constant
            ' for one system and multiplied by ProjectInfo.Offset from a threshold upward. Any
            ' other system leaves it as sampled.
            Select Case unitSystem
                Case BinaryResources.GetInt(0)
                    cohesionSum /= BinaryResources.GetDouble(86)
                Case Is >= BinaryResources.GetInt(3)
                    cohesionSum *= section.ProjectInfo.Offset
            End Select

            ' The divisor is sampleCount plus a resource constant, not a count of the samples
            ' taken here. The averages therefore depend on that constant matching the pre-loop
            ' sample and the loop range.
            cohesionSum /= sampleCount + BinaryResources.GetDouble(9)
            frictionSum /= sampleCount + BinaryResources.GetDouble(9)

            ' This Footing is created only to evaluate the equation below. No other state is read
            ' from it.
            Dim footing As New FootingModule.Footing(CBool(BinaryResources.GetInt(1)))

            ' The cohesion-cotangent term comes from the line and the stage settings, not from the
            ' soil averages sampled above.
            cotPhiTerm = WallStressCalculator.Calc_RT_Line_cACotPHI(stage, rtLine, stageSettings, CBool(BinaryResources.GetInt(1)), wall, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))

            ' The averaged strengths, surcharge, gradient, embedment and load inclination all meet
            ' here. capacityInput, the three result arguments and the formula builder are passed
            ' through ByRef, and the function returns whatever this equation returns.
            RT_Line_BearingCapacity_qU = footing.BearingCapacityEquation_qU(formula, capacityInput, widthTerm, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)), embedment, loadInclination, stressGradient, cohesionSum, frictionSum, surchargeStress, capacityResult1, cotPhiTerm, capacityResult2, capacityResult3, stageSettings.gk)

        End Function

        ''' <summary>
        ''' Integrates a trapezoidal vertical load along the line, segment by segment. Each end's
        ''' intensity is weightFactor times sve plus qy. Each segment's force and its moment about
        ''' pivotX are added to moment and netForce, which are never reset here, so the caller must
        ''' start them at the value it wants. For example, a segment force of 30 whose centroid is
        ''' at x 3 adds 60 to the moment for pivotX 5, and a centroid past the pivot gives a
        ''' negative contribution.
        ''' </summary>
        Public Shared Sub RT_LineCalculateWnetAndMoments(ByRef rtLine As SectionGeometry.RtLine, ByRef stage As Integer, ByRef pivotX As Double, ByRef moment As Double, ByRef netForce As Double, Optional ByRef weightFactor As Double = 1)

            ' When the first and last x are equal, the line has no horizontal extent, so neither
            ' the force nor the moment changes.
            If rtLine.xp(BinaryResources.GetInt(1)) <> rtLine.xp(rtLine.np) Then

                Dim backwardIndex As Integer
                Dim forwardIndex As Integer
                Dim segmentWidth As Double
                Dim segmentForce As Double
                Dim centroidOffset As Double
                Dim centroidX As Double

                ' The direction of the line only decides whether the centroid offset is measured
                ' forward or backward from the segment's first point. Both branches produce the
                ' same segment force.
                If rtLine.xp(BinaryResources.GetInt(1)) < rtLine.xp(rtLine.np) Then

                    For forwardIndex = BinaryResources.GetInt(0) To rtLine.np Step BinaryResources.GetInt(0)
                        segmentWidth = Math.Abs(rtLine.xp(forwardIndex) - rtLine.xp(forwardIndex - BinaryResources.GetInt(0)))
                        ' weightFactor scales only the sve terms. The qy surcharge terms enter
                        ' unscaled, so a factor of 0 leaves only the surcharge.
                        segmentForce = BinaryResources.GetDouble(17) * (weightFactor * (rtLine.sve(forwardIndex - BinaryResources.GetInt(0), stage) + rtLine.sve(forwardIndex, stage)) + rtLine.qy(forwardIndex - BinaryResources.GetInt(0), stage) + rtLine.qy(forwardIndex, stage)) * segmentWidth
                        ' TrapezoidRight_Center receives the segment width and the two end
                        ' intensities, and its result is used as the centroid's distance from the
                        ' segment's first point.
                        centroidOffset = GeometryHelpers.TrapezoidRight_Center(segmentWidth, weightFactor * rtLine.sve(forwardIndex - BinaryResources.GetInt(0), stage) + rtLine.qy(forwardIndex - BinaryResources.GetInt(0), stage), weightFactor * rtLine.sve(forwardIndex, stage) + rtLine.qy(forwardIndex, stage))
                        centroidX = rtLine.xp(forwardIndex - BinaryResources.GetInt(0)) + centroidOffset
                        ' The lever arm keeps its sign, so segments on either side of the pivot
                        ' can cancel each other.
                        moment += segmentForce * (pivotX - centroidX)
                        netForce += segmentForce
                    Next forwardIndex

                Else
                    For backwardIndex = BinaryResources.GetInt(0) To rtLine.np Step BinaryResources.GetInt(0)
                        segmentWidth = Math.Abs(rtLine.xp(backwardIndex) - rtLine.xp(backwardIndex - BinaryResources.GetInt(0)))
                        segmentForce = BinaryResources.GetDouble(17) * (weightFactor * rtLine.sve(backwardIndex - BinaryResources.GetInt(0), stage) + rtLine.qy(backwardIndex - BinaryResources.GetInt(0), stage) + weightFactor * rtLine.sve(backwardIndex, stage) + rtLine.qy(backwardIndex, stage)) * segmentWidth
                        centroidOffset = GeometryHelpers.TrapezoidRight_Center(segmentWidth, weightFactor * rtLine.sve(backwardIndex - BinaryResources.GetInt(0), stage) + rtLine.qy(backwardIndex - BinaryResources.GetInt(0), stage), weightFactor * rtLine.sve(backwardIndex, stage) + rtLine.qy(backwardIndex, stage))
                        ' x decreases along this line, so the offset is subtracted to place the
                        ' centroid between the two points.
                        centroidX = rtLine.xp(backwardIndex - BinaryResources.GetInt(0)) - centroidOffset
                        moment += segmentForce * (pivotX - centroidX)
                        netForce += segmentForce
                    Next backwardIndex
                End If

            End If

        End Sub

        ''' <summary>
        ''' Adds each point load QLy at the stage to force, and adds its moment about pivotX to
        ''' moment. Unlike the distributed-load routine, the lever arm is an absolute distance, so
        ''' every point load adds to the moment with the same sign whichever side of the pivot it
        ''' lies on. Nothing is added when xp is Nothing, and both totals accumulate onto the values
        ''' passed in.
        ''' </summary>
        Public Shared Sub RT_LineCalculateQYLinetForceAndMoments(ByRef rtLine As SectionGeometry.RtLine, ByRef stage As Integer, ByRef pivotX As Double, ByRef moment As Double, ByRef force As Double)
            ' Adds the forces and moments of the line loads
            If rtLine.xp IsNot Nothing Then
                For pointIndex As Integer = BinaryResources.GetInt(1) To rtLine.xp.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                    force += rtLine.QLy(pointIndex, stage)
                    moment += Math.Abs(pivotX - rtLine.xp(pointIndex)) * rtLine.QLy(pointIndex, stage)

                Next
            End If

        End Sub

        ''' <summary>
        ''' Builds a horizontal line at the given elevation from xStart to xEnd. At each point it
        ''' stores soil strength and weights, pore pressure and vertical stress for the stage. The
        ''' soil and stress lookups use an x clamped to the wall side's surface limit, so points
        ''' beyond that limit take the soil found at the limit. The x stored in xp and the x used
        ''' for the water calls stay unclamped.
        ''' </summary>
        Public Shared Function MSE_SetBaseRTline(ByRef stage As Integer, ByRef xStart As Double, ByRef xEnd As Double, ByRef stepLength As Double, ByRef elevation As Double,
                                                 ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef section As SummaryTableBuilder.DesignSection, ByRef wallIndex As Integer,
                                                 ByRef stageSettings As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByRef codeSet As SoilCodeDefaults.SoilCodeSet,
                                                 ByRef project As CountryLookup.ProjectModel, ByRef solver As WallAnalysis.WallSolver, ByRef wallSide As Integer) As SectionGeometry.RtLine

            MSE_SetBaseRTline = Nothing

            Dim pointCount As Integer
            ' The point count is the span divided by stepLength, raised to at least a resource
            ' constant, and then rounded by CInt. For example, 0 to 10 with a step of 0.5 gives
            ' 20. stepLength must be non-zero, because a non-finite quotient cannot be converted
            ' to Integer.
            pointCount = CInt(Math.Max(Math.Abs(xStart - xEnd) / stepLength, BinaryResources.GetDouble(9)))

            MSE_SetBaseRTline.np = pointCount
            ' np is set before Redim_RT_Line is called, and the point arrays are written only
            ' after that call.
            WallStressCalculator.Redim_RT_Line(MSE_SetBaseRTline, stage, CBool(BinaryResources.GetInt(0)))

            Dim leftLimitX, rightLimitX As Double
            ' The left limit is the last point of the left surface and the right limit is the
            ' first point of the right surface. Both are fixed for the whole loop.
            leftLimitX = stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X
            rightLimitX = stageSettings.RightSurface(BinaryResources.GetInt(1)).X

            For pointIndex As Integer = BinaryResources.GetInt(1) To MSE_SetBaseRTline.np Step BinaryResources.GetInt(0)

                ' x is interpolated linearly and reaches xEnd at the last point. For example,
                ' xStart 0, xEnd 10, np 20 and pointIndex 5 give 2.5.
                MSE_SetBaseRTline.xp(pointIndex) = xStart + (xEnd - xStart) * pointIndex / MSE_SetBaseRTline.np
                MSE_SetBaseRTline.yp(pointIndex) = elevation
                Dim soil As New EarthPressure.SoilLayer2(CBool(BinaryResources.GetInt(1)))
                Dim xClamped As Double = MSE_SetBaseRTline.xp(pointIndex)

                ' On the left side x is capped at the left limit, and on the right side it is
                ' raised to the right limit.
                If wallSide <= BinaryResources.GetInt(1) Then
                    xClamped = Math.Min(xClamped, leftLimitX)
                Else
                    xClamped = Math.Max(xClamped, rightLimitX)
                End If

                ' The boring is looked up at the clamped x for each point, so the soil and stress
                ' at one point never use another point's boring.
                Dim localBoring As BoringHelpers.Boring = section.BoringAtX(xClamped, stage, soils, project.Borings, project, CBool(BinaryResources.GetInt(1)))

                soil = UnitConversions.SoilAt_XYZ(stage, xClamped, MSE_SetBaseRTline.yp(pointIndex), stageSettings, localBoring, section.MyWall(wallIndex), soils, codeSet, CBool(BinaryResources.GetInt(1)), section, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), project.Slabs, project, BinaryResources.GetDouble(8))
                ' Friction is converted by a constant ratio before it is stored. fri and frj get
                ' the same value, so both sides of a point agree.
                MSE_SetBaseRTline.fri(pointIndex) = soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                MSE_SetBaseRTline.frj(pointIndex) = MSE_SetBaseRTline.fri(pointIndex)

                ' Cohesion is scaled by ProjectInfo.Offset, the same factor the bearing routine
                ' applies for the higher unit systems.
                MSE_SetBaseRTline.ci(pointIndex) = soil.Cohesion * section.ProjectInfo.Offset
                MSE_SetBaseRTline.cj(pointIndex) = MSE_SetBaseRTline.ci(pointIndex)

                MSE_SetBaseRTline.SoilType(pointIndex) = soil.SoilType
                MSE_SetBaseRTline.Kx(pointIndex) = soil.ShearStiffnessX
                MSE_SetBaseRTline.gd(pointIndex) = soil.UnitWeightDry
                MSE_SetBaseRTline.gt(pointIndex) = soil.UnitWeightTotal

                ' Water_EL is invoked at the unclamped x just before Water_UatXYZ reads the pore
                ' pressure at the same point.
                FlowBoundaryHelpers.Water_EL(stage, options, MSE_SetBaseRTline.xp(pointIndex), section.MyWall(wallIndex).X, section.Walls(BinaryResources.GetInt(1)).Stages(stage))
                MSE_SetBaseRTline.up(pointIndex, stage) = FlowBoundaryHelpers.Water_UatXYZ(stage, options, section.MyWall(wallIndex), stageSettings, stageSettings, MSE_SetBaseRTline.xp(pointIndex), MSE_SetBaseRTline.yp(pointIndex), BinaryResources.GetDouble(8), section.ProjectInfo.UnitSystem, section.ProjectInfo, section, solver, project)
                ' The vertical stress uses the clamped x and the point's boring, matching the soil
                ' lookup above.
                MSE_SetBaseRTline.sve(pointIndex, stage) = SurfaceCalculations.SVE_QUICK(stage, xClamped, MSE_SetBaseRTline.yp(pointIndex), localBoring, soils, section, CBool(BinaryResources.GetInt(0)), codeSet, project)
            Next pointIndex

            ' IsAtBot is filled with a single constant after all points are set.
            GeometryHelpers.ArraySetVal(MSE_SetBaseRTline.IsAtBot, BinaryResources.GetDouble(3))

        End Function

        ''' <summary>
        ''' Turns a surcharge into horizontal pressure on the line. For each point at or below the
        ''' surcharge's top, the vertical stress is spread over a range bounded by the project's
        ''' left or right edge, depending on the point's direction. That stress is multiplied by the
        ''' larger of two Coulomb Ka values and added to qx at the surcharge stage. The stage index
        ''' is capped at the surcharge's stage count, and qx accumulates, so repeated calls stack
        ''' their surcharges.
        ''' </summary>
        Public Shared Sub DistributeSurchargeOnRTlineKa(ByRef rtLine As SectionGeometry.RtLine, ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef surcharge As SurchargeCalculations.Surcharge, ByRef elevation As Double, ByRef wallIndex As Integer, ByRef stageSettings As StageListHelpers.StageSettings, ByVal pressureMethod As Integer)

            ' Distributes the section surcharges as horizontal pressure on the line

            Dim surchargeStage As Integer = Math.Min(stage, surcharge.Stages.Count - BinaryResources.GetInt(0))

            ' A line with no points is left unchanged.
            If rtLine.xp IsNot Nothing Then
                Dim direction As Double = rtLine.xDir(BinaryResources.GetInt(1))

                ' A zero direction at the first point, or a yDir equal to the tested constant,
                ' means the line gets no surcharge pressure.
                If direction = BinaryResources.GetDouble(8) OrElse rtLine.yDir(BinaryResources.GetInt(1)) = BinaryResources.GetInt(0) Then Return

                Dim maxX As Double = GeometryHelpers.Array_FindMax(rtLine.xp)
                Dim minX As Double = GeometryHelpers.Array_FindMin(rtLine.xp)

                ' The surcharge is skipped when it lies wholly on the far side of the line's x
                ' range in the direction the line faces.
                If direction > BinaryResources.GetDouble(8) Then
                    If surcharge.GetX(BinaryResources.GetInt(1)) >= maxX Then Return
                Else
                    If surcharge.GetX(BinaryResources.GetInt(0)) < minX Then Return
                End If

                Dim leftX, rightX As Double

                ' These project edges are the outer bounds of each point's integration range.
                leftX = section.ProjectInfo.Left
                rightX = section.ProjectInfo.Right

                Dim frictionDeltaI, frictionDeltaJ, kaI, kaJ As New List(Of Double)
                Dim topZ As Double

                ' topZ is the higher of the surcharge's two z values. Points above it are skipped
                ' further down.
                topZ = Math.Max(surcharge.GetZ(BinaryResources.GetInt(1), surchargeStage), surcharge.GetZ(BinaryResources.GetInt(0), surchargeStage))

                For pointIndex As Integer = BinaryResources.GetInt(1) To rtLine.xp.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    Dim verticalStress As Double = BinaryResources.GetDouble(8)
                    Dim xFrom As Double
                    Dim xTo As Double

                    ' The point's own xDir picks the range on its side. If xDir equals the tested
                    ' value, neither branch assigns, and because VB keeps a loop-body local
                    ' declared without an initializer between passes, xFrom and xTo retain the
                    ' previous point's values (zero on the first pass).
                    If rtLine.xDir(pointIndex) > BinaryResources.GetInt(1) Then
                        xFrom = leftX
                        xTo = rtLine.xp(pointIndex)
                    ElseIf rtLine.xDir(pointIndex) < BinaryResources.GetInt(1) Then
                        xFrom = rtLine.xp(pointIndex)
                        xTo = rightX
                    End If

                    If rtLine.yp(pointIndex) > topZ Then Continue For

                    Dim spreadAngle As Double = BinaryResources.GetDouble(8)
                    Dim spreadAngleRad As Double
                    Dim nextIndex As Integer
                    Dim horizontalStress As Double

                    ' The default spread angle depends on the first wall's first-stage STRIP_BETA.
                    ' One pressure method replaces it with a constant plus a share of the point's
                    ' frj, converted to degrees.
                    spreadAngle = BinaryResources.GetDouble(198) - section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).STRIP_BETA
                    Select Case pressureMethod - BinaryResources.GetInt(0)
                        Case 2
                            spreadAngle = (BinaryResources.GetDouble(309) + GeometryHelpers.DEG(rtLine.frj(pointIndex)) / BinaryResources.GetDouble(11))
                    End Select

                    ' The angle is converted to radians because the distribution routine is given
                    ' the angle in that form.
                    spreadAngleRad = GeometryHelpers.ToRadians(spreadAngle)

                    ' Both listed methods use the same distribution call. Any other method leaves
                    ' verticalStress at the value it was given when the loop pass began.
                    Select Case pressureMethod
                        Case BinaryResources.GetInt(0)
                            verticalStress = DistributeVerticalSurchageAtXZspecial(surcharge, surchargeStage, rtLine.xp(pointIndex), rtLine.yp(pointIndex), spreadAngleRad, xFrom, xTo)
                        Case BinaryResources.GetInt(3) To BinaryResources.GetInt(3) + BinaryResources.GetInt(0)
                            verticalStress = DistributeVerticalSurchageAtXZspecial(surcharge, surchargeStage, rtLine.xp(pointIndex), rtLine.yp(pointIndex), spreadAngleRad, xFrom, xTo)
                    End Select

                    ' The wall friction delta is used only when UseWallFRA is set. Otherwise a
                    ' constant goes into the Ka formula.
                    If stageSettings.UseWallFRA Then
                        frictionDeltaI.Add(Return_ActiveWallFrictionDeltaRAD(section.MyWall(wallIndex), rtLine.fri(pointIndex)))
                    Else
                        frictionDeltaI.Add(BinaryResources.GetDouble(8))
                    End If
                    If stageSettings.UseWallFRA Then
                        frictionDeltaJ.Add(Return_ActiveWallFrictionDeltaRAD(section.MyWall(wallIndex), rtLine.frj(pointIndex)))
                    Else
                        frictionDeltaJ.Add(BinaryResources.GetDouble(8))
                    End If

                    ' The next index is capped at np, so the last point never reads an inclination
                    ' beyond the line.
                    nextIndex = Math.Min(pointIndex + BinaryResources.GetInt(0), rtLine.np)

                    ' kaI uses this point's inclination and kaJ uses the next point's. The larger
                    ' of the two governs below.
                    kaI.Add(EarthPressure.Coulomb_Ka(rtLine.fri(pointIndex), rtLine.an(pointIndex), BinaryResources.GetDouble(8), frictionDeltaI(pointIndex), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0))))
                    kaJ.Add(EarthPressure.Coulomb_Ka(rtLine.frj(pointIndex), rtLine.an(nextIndex), BinaryResources.GetDouble(8), frictionDeltaJ(pointIndex), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0))))

                    ' For example, Ka values of 0.30 and 0.33 with a vertical stress of 20 add 6.6
                    ' to qx.
                    horizontalStress = Math.Max(kaI(pointIndex), kaJ(pointIndex)) * verticalStress
                    rtLine.qx(pointIndex, surchargeStage) += horizontalStress
                Next pointIndex
            End If

        End Sub

        ''' <summary>
        ''' Picks the governing stage for a wall and runs the length search overload on it with a
        ''' temporary code set. It then rebuilds and checks every support in that stage. If the
        ''' largest subgrade reaction ratio is still at or above the threshold, it raises the total
        ''' reinforcement length step by step until every ratio drops below it. The result is a
        ''' resource constant, -1 or 0, depending on which exit is reached.
        ''' </summary>
        Public Shared Function MSE_OptimizeReinfLength(ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel, ByRef wallIndex As Integer) As Double

            Dim checkMessage As String = Nothing
            Dim criticalStage As Integer = -1
            ' lowestLevel starts at a sentinel. Only a stage with a strictly smaller
            ' MaxIterationFactor replaces the current choice, so on ties the earlier stage wins.
            Dim lowestLevel As Double = BinaryResources.GetDouble(236)
            Dim tempCode As SoilCodeDefaults.SoilCodeSet
            Dim maxAnchorLength As Double
            Dim maxRatio As Double

            For stageIndex As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages Step BinaryResources.GetInt(0)

                ' A stage qualifies only when fb is set, enough supports of the flagged types
                ' exist, and hf exceeds the threshold.
                If section.Walls(wallIndex).Stages(stageIndex).fb = True Then

                    Dim flags As New List(Of Integer)
                    flags.Add(BinaryResources.GetInt(19))
                    flags.Add(BinaryResources.GetInt(20))
                    flags.Add(BinaryResources.GetInt(21))
                    Dim supportIndices As New List(Of Integer)

                    supportIndices = section.ReturnSupportList(wallIndex, flags, stageIndex, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), section.Walls(wallIndex).Stages(stageIndex).DR_Side)

                    If supportIndices.Count > BinaryResources.GetInt(1) Then
                        If section.Walls(wallIndex).Stages(stageIndex).hf > BinaryResources.GetInt(1) Then
                            If section.Walls(wallIndex).Stages(stageIndex).MaxIterationFactor < lowestLevel Then
                                lowestLevel = section.Walls(wallIndex).Stages(stageIndex).MaxIterationFactor
                                criticalStage = stageIndex
                            End If
                        End If
                    End If
                End If
            Next

            ' When no stage qualified, criticalStage keeps its initial -1 and the function returns
            ' a constant without touching any support.
            If criticalStage < BinaryResources.GetInt(1) Then
                MSE_OptimizeReinfLength = BinaryResources.GetDouble(8)
                Exit Function
            End If

            tempCode = New SoilCodeDefaults.SoilCodeSet

            Dim codeIndex As Integer = section.Return_UserCodeIndex()
            ' tempCode is filled for the critical stage and reused by the search and by every
            ' support check below.
            section.Return_TempUserCode(criticalStage, codeIndex, tempCode)
            Dim tuningValue1, tuningValue2 As Double
            Dim converged As Boolean
            ' By position, these two values become the search overload's maxFs and minFbc targets.
            tuningValue1 = BinaryResources.GetDouble(83)
            tuningValue2 = BinaryResources.GetDouble(11)

            converged = MSE_OptimizeReinfLength(criticalStage, section, section.ProjectInfo, section.Walls(wallIndex).Stages(criticalStage), wallIndex, section.Walls(wallIndex).Stages(criticalStage).DR_Side, project, project.Sleeves, tempCode, section.Walls(wallIndex).Stages(criticalStage).WaterData, section.Walls(wallIndex).Settings, codeIndex, CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), tuningValue1, tuningValue2)

            If converged = True Then
                Dim supportFlags As New List(Of Integer)
                supportFlags.Add(BinaryResources.GetInt(19))
                supportFlags.Add(BinaryResources.GetInt(20))
                supportFlags.Add(BinaryResources.GetInt(21))
                Dim supports As New List(Of Integer)
                ' The support list is read again with the same flags, stage and side that the
                ' search used.
                supports = section.ReturnSupportList(wallIndex, supportFlags, criticalStage, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), section.Walls(wallIndex).Stages(criticalStage).DR_Side)

                If supports.Count = 0 Then
                    MSE_OptimizeReinfLength = BinaryResources.GetDouble(8)
                    Exit Function
                End If

                Dim stageCount As Integer = section.GetNumberOfStages
                Dim elementFlag As Integer = BinaryResources.GetInt(21)

                Dim spacing As Double
                spacing = BinaryResources.GetDouble(9)

                For Each supportIndex As Integer In supports
                    ' Each support's reinforcement elements are rebuilt for all stages before
                    ' UpdateSingleSupportChecks runs on it, so the check sees the new elements.
                    section.Supports2(supportIndex).SetSoilReinfElementsAllStages(elementFlag, spacing, stageCount, CBool(BinaryResources.GetInt(1)))
                    Call UpdateSingleSupportChecks(section, Nothing, wallIndex, codeIndex, tempCode, -1, section.UseCustomLineMode, checkMessage, "", Nothing, project, section.Supports2(supportIndex))
                Next

                ' maxRatio is the largest SubgradeReactions value at the critical stage across the
                ' supports. maxAnchorLength is the longest child support length at that stage and
                ' starts from the Double default.
                maxRatio = BinaryResources.GetDouble(8)
                For Each supportIndex As Integer In supports
                    maxRatio = Math.Max(maxRatio, section.Supports2(supportIndex).SubgradeReactions(criticalStage))
                    maxAnchorLength = Math.Max(maxAnchorLength, section.Supports2(supportIndex).ChildSupports(criticalStage).l)
                Next

                If maxRatio >= BinaryResources.GetDouble(9) Then

                    Dim wallHeight As Double
                    Dim lengthIncrement As Double
                    Dim startLength As Double
                    Dim maxLength As Double
                    ' A zero active height leaves no basis for the length limit, so the function
                    ' returns a constant.
                    wallHeight = section.Walls(wallIndex).Stages(criticalStage).WallTopActive - section.Walls(wallIndex).Stages(criticalStage).WallBottomActive
                    If wallHeight = BinaryResources.GetDouble(8) Then
                        MSE_OptimizeReinfLength = BinaryResources.GetDouble(8)
                        Exit Function
                    End If

                    lengthIncrement = BinaryResources.GetDouble(9)
                    If section.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                        lengthIncrement = BinaryResources.GetDouble(17)
                    End If

                    ' The start is the first support's total length, raised to at least the
                    ' longest child length and the increment, plus one increment. For example, 4 +
                    ' 2 = 6, a child length of 5 and an increment of 0.5 give a start of 6.5.
                    startLength = (section.Supports2(supports(BinaryResources.GetInt(1))).Lfix + section.Supports2(supports(BinaryResources.GetInt(1))).Lfree)
                    startLength = Math.Max(startLength, maxAnchorLength)
                    startLength = Math.Max(startLength, lengthIncrement) + lengthIncrement

                    ' The upper bound scales with the wall height and is rounded. It is floored at
                    ' a multiple of the increment, and a start above it ends the search at once.
                    maxLength = Math.Round(BinaryResources.GetDouble(83) * wallHeight, BinaryResources.GetInt(1))
                    maxLength = Math.Max(maxLength, BinaryResources.GetDouble(83) * lengthIncrement)

                    If startLength > maxLength Then
                        MSE_OptimizeReinfLength = BinaryResources.GetDouble(8)
                        Exit Function
                    End If

                    ' This unit test reads project.GeneralInfo, while the increment above reads
                    ' section.ProjectInfo.
                    If project.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then
                        spacing = BinaryResources.GetDouble(1)
                    End If

                    ' Increase the reinforcement length step by step until all checks pass
                    For trialLength As Double = startLength To maxLength Step lengthIncrement

                        ' Lfix is chosen so that Lfix + Lfree equals the trial length. Every
                        ' support therefore gets the same total length, even when their Lfree
                        ' values differ; for example, a trial length of 7 and Lfree 2 give Lfix 5.
                        For Each supportIndex As Integer In supports
                            section.Supports2(supportIndex).Lfix = trialLength - section.Supports2(supportIndex).Lfree
                            section.Supports2(supportIndex).SetSoilReinfElementsAllStages(elementFlag, spacing, stageCount, CBool(BinaryResources.GetInt(1)))
                            Call UpdateSingleSupportChecks(section, Nothing, wallIndex, codeIndex, tempCode, -1, section.UseCustomLineMode, checkMessage, "", Nothing, project, section.Supports2(supportIndex))
                        Next

                        ' The ratio is recomputed after each trial. The first length at which
                        ' every support falls below the threshold ends the function, leaving that
                        ' length in place.
                        maxRatio = BinaryResources.GetDouble(8)
                        For Each supportIndex As Integer In supports
                            maxRatio = Math.Max(maxRatio, section.Supports2(supportIndex).SubgradeReactions(criticalStage))
                        Next

                        If maxRatio < BinaryResources.GetDouble(9) Then
                            MSE_OptimizeReinfLength = BinaryResources.GetDouble(3)
                            Exit Function
                        End If
                    Next

                    ' Reached only when no trial length brought every ratio below the threshold.
                    converged = CBool(BinaryResources.GetInt(1))
                End If
            End If

            ' Returns -1 only when converged and the constant comparison are both true, and 0
            ' otherwise. Every earlier exit returns a constant instead.
            MSE_OptimizeReinfLength = If(converged And BinaryResources.GetInt(1) = 0, -1, 0)

        End Function

    End Class

End Module
