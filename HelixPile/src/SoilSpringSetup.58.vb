' Estimates a total force along a straight trial line from (startX, startY) to endPoint by cutting
' it into slices and summing a force balance for each slice. At every slice boundary it samples
' soil strength, vertical stress, pore pressure and a water-line value through UnitConversions,
' SurfaceCalculations and FlowBoundaryHelpers. These boundary samples are then paired into
' per-slice weight, water forces and combined strength. Each slice's base normal force comes from
' a closed-form expression with optional seismic scaling from the stage, and rock slices refine it
' iteratively through ShearStrength. The outputs are the returned total, floored at a resource
' value, and the counter written to sliceCount.
Imports System.Math

Partial Module SoilSpringSetup

    ''' <summary>
    ''' Boundary arrays are filled in a fixed order: end node, then start node, then interior nodes.
    ''' The loop reads slope, chordAngle and edgeX, which are set only from the two end nodes, so
    ''' this order is needed. sliceCount is an output: GetInt(3) on the zero-width path, otherwise
    ''' the running count built in the slice loops, or -1 when a slice's denominator drops below the
    ''' threshold.
    ''' </summary>
    Public Function Rx_Pass_PT(ByVal stageIndex As Integer, ByRef solver As WallSolver, ByRef options As FlowBoundaryHelpers.AnalysisOptions _
                        , ByRef direction As Integer, ByVal startY As Double, ByVal startX As Double, ByVal endPoint As GraphDrawing2.DataPoint _
                        , ByRef stage As StageSettings, ByRef otherStage As StageSettings, ByRef boringData As BoringHelpers.Boring _
                        , ByVal factorK As Double, ByVal sliceWidth As Double, ByVal factorM As Double _
                        , ByRef sliceCount As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeSet _
                        , ByRef section As SummaryTableBuilder.DesignSection, ByRef flag As Boolean, ByRef wall As RetainingWall, ByRef project As ProjectModel _
                        ) As Double

        Dim totalForce As Double
        Dim hasRock As Boolean
        Dim numerator As Double, force As Double
        Dim idx As Integer
        Dim slope As Double
        Dim nSlices As Integer

        ' A requested slice width equal to the GetDouble(8) resource skips the slice analysis
        ' entirely. The total is set to that same value and sliceCount to GetInt(3), and the final
        ' Max keeps that total as the result.
        If sliceWidth = BinaryResources.GetDouble(8) Then
            totalForce = BinaryResources.GetDouble(8)
            sliceCount = BinaryResources.GetInt(3)
        Else
            ' Without seismic loading, the weight multiplier and the horizontal coefficient keep
            ' their GetDouble(9) and GetDouble(8) resource values.
            Dim verticalFactor As Double = BinaryResources.GetDouble(9)
            Dim horizontalFactor As Double = BinaryResources.GetDouble(8)
            If stage.EQ_Use Then
                ' The weight multiplier becomes GetDouble(9) / (GetDouble(9) + EQ_ay), so a larger
                ' EQ_ay shrinks every slice weight. The horizontal coefficient is EQ_ax times
                ' direction, floored by Max at GetDouble(8), so with direction -1 a positive EQ_ax
                ' gives a negative product that the floor replaces.
                verticalFactor = BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) + stage.EQ_ay)
                horizontalFactor = Max(stage.EQ_ax * direction, BinaryResources.GetDouble(8))
            End If
            ' The slice count is the rounded ratio of horizontal span to requested width, raised
            ' to at least GetInt(16). The width is then recomputed from the signed span so the
            ' slices fit exactly. For a span of 10 and a requested width of 0.4 the ratio is 25;
            ' if 25 is above the minimum, the width stays 0.4, or becomes -0.4 when endPoint lies
            ' left of startX, so baseX then steps leftward.
            nSlices = CInt(Round(Abs(endPoint.X - startX) / sliceWidth, BinaryResources.GetInt(1)))
            nSlices = Max(nSlices, BinaryResources.GetInt(16))
            sliceWidth = (endPoint.X - startX) / nSlices

            ' Arrays with upper bound nSlices hold values at slice boundaries (nodes), from the
            ' start node at index GetInt(1) to the end node at nSlices.
            Dim baseY(nSlices) As Double
            Dim surfaceY(nSlices) As Double
            Dim baseX(nSlices) As Double
            Dim cohesion(nSlices) As Double
            Dim friction(nSlices) As Double
            Dim baseU(nSlices) As Double
            Dim surfaceU(nSlices) As Double
            Dim verticalStress(nSlices) As Double
            Dim loadA(nSlices) As Double
            Dim soils(nSlices) As EarthPressure.SoilLayer2
            Dim isRock(nSlices) As Boolean
            ' Arrays with upper bound nSlices - GetInt(0) hold per-slice values, each keyed by its
            ' later node's index minus GetInt(0).
            Dim baseLength(nSlices - BinaryResources.GetInt(0)) As Double
            Dim surfaceLength(nSlices - BinaryResources.GetInt(0)) As Double
            Dim baseAngle(nSlices - BinaryResources.GetInt(0)) As Double
            Dim surfaceAngle(nSlices - BinaryResources.GetInt(0)) As Double
            Dim dx As Double, waterForce As Double
            Dim normalForce(nSlices - BinaryResources.GetInt(0)) As Double
            Dim shearForce(nSlices - BinaryResources.GetInt(0)) As Double
            Dim waterLine(nSlices - BinaryResources.GetInt(0)) As Double
            Dim waterLineNext(nSlices - BinaryResources.GetInt(0)) As Double
            Dim surfaceWaterForce(nSlices - BinaryResources.GetInt(0)) As Double
            Dim baseWaterForce(nSlices - BinaryResources.GetInt(0)) As Double
            Dim weight(nSlices - BinaryResources.GetInt(0)) As Double
            Dim loadB(nSlices - BinaryResources.GetInt(0)) As Double
            Dim avgCohesion(nSlices - BinaryResources.GetInt(0)) As Double
            Dim avgFriction(nSlices - BinaryResources.GetInt(0)) As Double
            Dim waterEl(nSlices) As Double
            Dim edgeX As Double
            ' Every sampled cohesion is divided by this value, so stored cohesion scales in
            ' proportion to ProjectInfo.w.
            Dim cohesionDivisor As Double = BinaryResources.GetDouble(9) / section.ProjectInfo.w
            Dim unitSystem As Integer = section.ProjectInfo.UnitSystem
            ' The end node is sampled first and separately because edgeX, set inside this block,
            ' is reused to clip the interior nodes' pore-pressure lookups.
            baseY(nSlices) = endPoint.Y
            baseX(nSlices) = endPoint.X
            ' chordAngle is the inclination of the whole trial line and is passed to every
            ' SoilAt_XYZ call; both it and slope divide by the horizontal span between the two end
            ' points.
            Dim chordAngle As Double = Atan((startY - baseY(nSlices)) / (startX - baseX(nSlices)))
            Dim cohesionFactor As Double, denominator As Double

            ' Soil at the end node is looked up at endPoint.Y offset by GetDouble(16), whereas the
            ' start and interior nodes use the line's own elevation.
            soils(nSlices) = UnitConversions.SoilAt_XYZ(stageIndex, baseX(nSlices), baseY(nSlices) - BinaryResources.GetDouble(16), stage, boringData, wall, soilLayers, codeSet, BinaryResources.GetInt(1) <> 0, section, flag, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, chordAngle)
            cohesion(nSlices) = soils(nSlices).Cohesion / cohesionDivisor
            ' Friction angles are multiplied by GetDouble(10) / GetDouble(90) here and at every
            ' node, and the later Tan calls use the result directly.
            friction(nSlices) = soils(nSlices).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            waterEl(nSlices) = FlowBoundaryHelpers.Water_EL(stageIndex, options, baseX(nSlices), solver.RES.x, section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex))
            verticalStress(nSlices) = SurfaceCalculations.SVE(project.Slabs, stageIndex, baseX(nSlices), baseY(nSlices), waterEl(nSlices), BinaryResources.GetDouble(8), stage, boringData, wall, BinaryResources.GetInt(1) <> 0, unitSystem, soilLayers, section, BinaryResources.GetInt(0) <> 0, flag, codeSet, BinaryResources.GetInt(0) <> 0, project)
            ' For a rightward line, edgeX is the X of the last RightSurface point and pore
            ' pressures are taken at Min(x, edgeX). For a leftward line, it is the LeftSurface
            ' point at index GetInt(1) and Max is used. Nodes beyond the surface edge therefore
            ' reuse the water state at that edge.
            If endPoint.X >= startX Then
                edgeX = stage.RightSurface(stage.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X
                baseU(nSlices) = FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, otherStage, Min(baseX(nSlices), edgeX), baseY(nSlices), BinaryResources.GetDouble(8), unitSystem, section.ProjectInfo, section, solver, project)
            Else
                edgeX = stage.LeftSurface(BinaryResources.GetInt(1)).X
                baseU(nSlices) = FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, otherStage, Max(baseX(nSlices), edgeX), baseY(nSlices), BinaryResources.GetDouble(8), unitSystem, section.ProjectInfo, section, solver, project)
            End If
            surfaceY(nSlices) = SurfaceCalculations.Y_Surface(stageIndex, baseX(nSlices), stage, wall, project, BinaryResources.GetInt(1) <> 0)
            If endPoint.X >= startX Then
                ' Surface pore pressure is floored by Max at GetDouble(8) before it enters the
                ' surface water force and the weight expression.
                surfaceU(nSlices) = Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, otherStage, Min(baseX(nSlices), edgeX), surfaceY(nSlices), BinaryResources.GetDouble(8), unitSystem, section.ProjectInfo, section, solver, project))
            Else
                surfaceU(nSlices) = Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, otherStage, Max(baseX(nSlices), edgeX), surfaceY(nSlices), BinaryResources.GetDouble(8), unitSystem, section.ProjectInfo, section, solver, project))
            End If
            Dim stressValue As Double
            ' A node counts as rock when SoilType equals GetInt(16) and RockStrengthModel exceeds
            ' GetInt(1). Its friction and cohesion entries are then passed to
            ' SetFrictionAndCohesion together with the effective stress, which is vertical stress
            ' minus base pore pressure.
            If soils(nSlices).SoilType = BinaryResources.GetInt(16) AndAlso soils(nSlices).RockStrengthModel > BinaryResources.GetInt(1) Then
                ' hasRock is set from GetInt(0), and this flag alone chooses between the two slice
                ' loops below.
                hasRock = BinaryResources.GetInt(0) <> 0
                isRock(nSlices) = BinaryResources.GetInt(0) <> 0
                stressValue = verticalStress(nSlices) - baseU(nSlices)
                ShearStrength.SetFrictionAndCohesion(soils(nSlices), stressValue, codeSet.Cases(BinaryResources.GetInt(1)).F_Su, friction(nSlices), cohesion(nSlices))
            End If

            ' The start node uses startY directly with no elevation offset, and its base and
            ' surface pore pressures are not clipped by edgeX.
            baseY(BinaryResources.GetInt(1)) = startY
            baseX(BinaryResources.GetInt(1)) = startX
            soils(BinaryResources.GetInt(1)) = UnitConversions.SoilAt_XYZ(stageIndex, baseX(BinaryResources.GetInt(1)), baseY(BinaryResources.GetInt(1)), stage, boringData, wall, soilLayers, codeSet, BinaryResources.GetInt(1) <> 0, section, flag, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, chordAngle)
            cohesion(BinaryResources.GetInt(1)) = soils(BinaryResources.GetInt(1)).Cohesion / cohesionDivisor
            friction(BinaryResources.GetInt(1)) = soils(BinaryResources.GetInt(1)).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            waterEl(BinaryResources.GetInt(1)) = FlowBoundaryHelpers.Water_EL(stageIndex, options, baseX(BinaryResources.GetInt(1)), solver.RES.x, section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex))
            verticalStress(BinaryResources.GetInt(1)) = SurfaceCalculations.SVE(project.Slabs, stageIndex, baseX(BinaryResources.GetInt(1)), baseY(BinaryResources.GetInt(1)), waterEl(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), stage, boringData, wall, BinaryResources.GetInt(1) <> 0, unitSystem, soilLayers, section, BinaryResources.GetInt(0) <> 0, flag, codeSet, BinaryResources.GetInt(0) <> 0, project)
            baseU(BinaryResources.GetInt(1)) = FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, otherStage, baseX(BinaryResources.GetInt(1)), baseY(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), unitSystem, section.ProjectInfo, section, solver, project)
            ' Interior nodes are placed on this straight chord, so every slice base shares the
            ' same inclination.
            slope = (baseY(nSlices) - baseY(BinaryResources.GetInt(1))) / (baseX(nSlices) - baseX(BinaryResources.GetInt(1)))
            surfaceY(BinaryResources.GetInt(1)) = SurfaceCalculations.Y_Surface(stageIndex, baseX(BinaryResources.GetInt(1)), stage, wall, project, BinaryResources.GetInt(1) <> 0)
            surfaceU(BinaryResources.GetInt(1)) = Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, otherStage, baseX(BinaryResources.GetInt(1)), surfaceY(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), unitSystem, section.ProjectInfo, section, solver, project))
            ' The start node's water-line value is set here because the loop fills waterLine only
            ' from the first interior node onward; the first slice reads it as its earlier-side
            ' term.
            waterLine(BinaryResources.GetInt(1)) = FlowBoundaryHelpers.Water_LineF(stageIndex, options, wall, stage, baseX(BinaryResources.GetInt(1)), baseY(BinaryResources.GetInt(1)), baseX(BinaryResources.GetInt(1)), surfaceY(BinaryResources.GetInt(1)), BinaryResources.GetDouble(9), unitSystem, section.ProjectInfo, section, solver, project, otherStage)
            If soils(BinaryResources.GetInt(1)).SoilType = BinaryResources.GetInt(16) AndAlso soils(BinaryResources.GetInt(1)).RockStrengthModel > BinaryResources.GetInt(1) Then
                hasRock = BinaryResources.GetInt(0) <> 0
                isRock(BinaryResources.GetInt(1)) = BinaryResources.GetInt(0) <> 0
                stressValue = verticalStress(BinaryResources.GetInt(1)) - baseU(BinaryResources.GetInt(1))
                ShearStrength.SetFrictionAndCohesion(soils(BinaryResources.GetInt(1)), stressValue, codeSet.Cases(BinaryResources.GetInt(1)).F_Su, friction(BinaryResources.GetInt(1)), cohesion(BinaryResources.GetInt(1)))
            End If

            Dim maxIter As Integer, iter As Integer
            Dim previousNormal As Double, normalStress As Double
            ' Each pass places node idx on the chord, samples it, and then closes the slice
            ' between nodes idx - GetInt(0) and idx. Sampling must come first because the slice
            ' terms read both nodes. The loop stops before the end node, and that last slice is
            ' finished after it.
            For idx = BinaryResources.GetInt(0) To nSlices - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                baseX(idx) = baseX(BinaryResources.GetInt(1)) + sliceWidth * idx
                baseY(idx) = baseY(BinaryResources.GetInt(1)) + (baseX(idx) - baseX(BinaryResources.GetInt(1))) * slope
                waterEl(idx) = FlowBoundaryHelpers.Water_EL(stageIndex, options, baseX(idx), solver.RES.x, section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex))
                soils(idx) = UnitConversions.SoilAt_XYZ(stageIndex, baseX(idx), baseY(idx), stage, boringData, wall, soilLayers, codeSet, BinaryResources.GetInt(1) <> 0, section, flag, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project.Slabs, project, chordAngle)
                cohesion(idx) = soils(idx).Cohesion / cohesionDivisor
                friction(idx) = soils(idx).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                verticalStress(idx) = SurfaceCalculations.SVE(project.Slabs, stageIndex, baseX(idx), baseY(idx), waterEl(idx), BinaryResources.GetDouble(8), stage, boringData, wall, BinaryResources.GetInt(1) <> 0, unitSystem, soilLayers, section, BinaryResources.GetInt(0) <> 0, flag, codeSet, BinaryResources.GetInt(0) <> 0, project)
                If endPoint.X >= startX Then
                    baseU(idx) = FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, otherStage, Min(baseX(idx), edgeX), baseY(idx), BinaryResources.GetDouble(8), unitSystem, section.ProjectInfo, section, solver, project)
                Else
                    baseU(idx) = FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, otherStage, Max(baseX(idx), edgeX), baseY(idx), BinaryResources.GetDouble(8), unitSystem, section.ProjectInfo, section, solver, project)
                End If
                If soils(idx).SoilType = BinaryResources.GetInt(16) AndAlso soils(idx).RockStrengthModel > BinaryResources.GetInt(1) Then
                    hasRock = BinaryResources.GetInt(0) <> 0
                    isRock(idx) = BinaryResources.GetInt(0) <> 0
                    stressValue = verticalStress(idx) - baseU(idx)
                    ShearStrength.SetFrictionAndCohesion(soils(idx), stressValue, codeSet.Cases(BinaryResources.GetInt(1)).F_Su, friction(idx), cohesion(idx))
                End If
                surfaceY(idx) = SurfaceCalculations.Y_Surface(stageIndex, baseX(idx), stage, wall, project, BinaryResources.GetInt(1) <> 0)
                If endPoint.X >= startX Then
                    ' Interior surface pore pressure comes from Water_U, whereas the start and end
                    ' nodes use Water_UatXYZ.
                    surfaceU(idx) = Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_U(stageIndex, options, Min(baseX(idx), edgeX), surfaceY(idx), solver.RES.x, section.ProjectInfo, section))
                Else
                    surfaceU(idx) = Max(BinaryResources.GetDouble(8), FlowBoundaryHelpers.Water_U(stageIndex, options, Max(baseX(idx), edgeX), surfaceY(idx), solver.RES.x, section.ProjectInfo, section))
                End If
                ' Base and surface segment lengths and inclinations come from node differences.
                ' The angles use Atan of rise over dx, which keeps them inside the Atan range
                ' whichever way the line steps.
                baseLength(idx - BinaryResources.GetInt(0)) = Sqrt((baseX(idx) - baseX(idx - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (baseY(idx) - baseY(idx - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))
                surfaceLength(idx - BinaryResources.GetInt(0)) = Sqrt((baseX(idx) - baseX(idx - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (surfaceY(idx) - surfaceY(idx - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))
                dx = baseX(idx) - baseX(idx - BinaryResources.GetInt(0))
                baseAngle(idx - BinaryResources.GetInt(0)) = Atan((baseY(idx) - baseY(idx - BinaryResources.GetInt(0))) / dx)
                surfaceAngle(idx - BinaryResources.GetInt(0)) = Atan((surfaceY(idx) - surfaceY(idx - BinaryResources.GetInt(0))) / dx)
                If endPoint.X >= startX Then
                    waterLine(idx) = FlowBoundaryHelpers.Water_LineF(stageIndex, options, wall, stage, Min(baseX(idx), edgeX), baseY(idx), Min(baseX(idx), edgeX), surfaceY(idx), BinaryResources.GetDouble(9), unitSystem, section.ProjectInfo, section, solver, project, otherStage)
                Else
                    waterLine(idx) = FlowBoundaryHelpers.Water_LineF(stageIndex, options, wall, stage, Max(baseX(idx), edgeX), baseY(idx), Max(baseX(idx), edgeX), surfaceY(idx), BinaryResources.GetDouble(9), unitSystem, section.ProjectInfo, section, solver, project, otherStage)
                End If
                ' For each slice, waterLineNext holds the water-line value at its later node,
                ' while waterLine at the earlier index supplies the other side; their difference
                ' in the force sum is the net water-line push across the slice.
                waterLineNext(idx - BinaryResources.GetInt(0)) = waterLine(idx)
                ' Surface and base water forces combine both end pressures with the segment length
                ' through the GetDouble(11) divisor. Weight does the same with vertical stress
                ' less GetDouble(8) times surface pressure over |dx|, and then takes the seismic
                ' multiplier.
                surfaceWaterForce(idx - BinaryResources.GetInt(0)) = (surfaceU(idx) + surfaceU(idx - BinaryResources.GetInt(0))) * surfaceLength(idx - BinaryResources.GetInt(0)) / BinaryResources.GetDouble(11)
                baseWaterForce(idx - BinaryResources.GetInt(0)) = (baseU(idx) + baseU(idx - BinaryResources.GetInt(0))) * baseLength(idx - BinaryResources.GetInt(0)) / BinaryResources.GetDouble(11)
                weight(idx - BinaryResources.GetInt(0)) = (verticalStress(idx) + verticalStress(idx - BinaryResources.GetInt(0)) - BinaryResources.GetDouble(8) * surfaceU(idx) - BinaryResources.GetDouble(8) * surfaceU(idx - BinaryResources.GetInt(0))) * Abs(baseX(idx) - baseX(idx - BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
                weight(idx - BinaryResources.GetInt(0)) *= verticalFactor
                ' Slice friction and cohesion are combined from both nodes, so a slice straddling
                ' a layer boundary gets a blended strength.
                avgFriction(idx - BinaryResources.GetInt(0)) = (friction(idx) + friction(idx - BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
                avgCohesion(idx - BinaryResources.GetInt(0)) = (cohesion(idx) + cohesion(idx - BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
            Next

            ' The last slice repeats the loop's slice formulas. The end node's pore pressure and
            ' water elevation are looked up again here with the edge clipping.
            idx = nSlices
            baseLength(idx - BinaryResources.GetInt(0)) = Sqrt((baseX(idx) - baseX(idx - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (baseY(idx) - baseY(idx - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))
            surfaceLength(idx - BinaryResources.GetInt(0)) = Sqrt((baseX(idx) - baseX(idx - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (surfaceY(idx) - surfaceY(idx - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))
            If endPoint.X >= startX Then
                waterLine(idx - BinaryResources.GetInt(0)) = FlowBoundaryHelpers.Water_LineF(stageIndex, options, wall, stage, Min(baseX(idx - BinaryResources.GetInt(0)), edgeX), baseY(idx - BinaryResources.GetInt(0)), Min(baseX(idx - BinaryResources.GetInt(0)), edgeX), surfaceY(idx - BinaryResources.GetInt(0)), BinaryResources.GetDouble(9), unitSystem, section.ProjectInfo, section, solver, project, otherStage)
            Else
                waterLine(idx - BinaryResources.GetInt(0)) = FlowBoundaryHelpers.Water_LineF(stageIndex, options, wall, stage, Max(baseX(idx - BinaryResources.GetInt(0)), edgeX), baseY(idx - BinaryResources.GetInt(0)), Max(baseX(idx - BinaryResources.GetInt(0)), edgeX), surfaceY(idx - BinaryResources.GetInt(0)), BinaryResources.GetDouble(9), unitSystem, section.ProjectInfo, section, solver, project, otherStage)
            End If
            ' The last slice's later-side water-line term is set to GetDouble(8), because
            ' waterLine is not sampled at the end node.
            waterLineNext(idx - BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)
            If endPoint.X >= startX Then
                baseU(idx) = FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, otherStage, Min(baseX(idx), edgeX), baseY(idx), BinaryResources.GetDouble(8), unitSystem, section.ProjectInfo, section, solver, project)
            Else
                baseU(idx) = FlowBoundaryHelpers.Water_UatXYZ(stageIndex, options, wall, stage, otherStage, Max(baseX(idx), edgeX), baseY(idx), BinaryResources.GetDouble(8), unitSystem, section.ProjectInfo, section, solver, project)
            End If
            waterEl(idx) = FlowBoundaryHelpers.Water_EL(stageIndex, options, baseX(idx), solver.RES.x, section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex))
            surfaceWaterForce(idx - BinaryResources.GetInt(0)) = (surfaceU(idx) + surfaceU(idx - BinaryResources.GetInt(0))) * surfaceLength(idx - BinaryResources.GetInt(0)) / BinaryResources.GetDouble(11)
            baseWaterForce(idx - BinaryResources.GetInt(0)) = (baseU(idx) + baseU(idx - BinaryResources.GetInt(0))) * baseLength(idx - BinaryResources.GetInt(0)) / BinaryResources.GetDouble(11)
            dx = baseX(idx) - baseX(idx - BinaryResources.GetInt(0))
            baseAngle(idx - BinaryResources.GetInt(0)) = Atan((baseY(idx) - baseY(idx - BinaryResources.GetInt(0))) / dx)
            surfaceAngle(idx - BinaryResources.GetInt(0)) = Atan((surfaceY(idx) - surfaceY(idx - BinaryResources.GetInt(0))) / dx)
            weight(idx - BinaryResources.GetInt(0)) = (verticalStress(idx) + verticalStress(idx - BinaryResources.GetInt(0)) - BinaryResources.GetDouble(8) * surfaceU(idx) - BinaryResources.GetDouble(8) * surfaceU(idx - BinaryResources.GetInt(0))) * Abs(baseX(idx) - baseX(idx - BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
            weight(idx - BinaryResources.GetInt(0)) *= verticalFactor
            avgFriction(idx - BinaryResources.GetInt(0)) = (friction(idx) + friction(idx - BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
            avgCohesion(idx - BinaryResources.GetInt(0)) = (cohesion(idx) + cohesion(idx - BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)

            ' For direction -1, each base angle is replaced by its absolute value, so the Sin
            ' terms below keep one sign whichever way the line slopes.
            If direction = -1 Then
                For idx = BinaryResources.GetInt(1) To nSlices - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    baseAngle(idx) = Abs(baseAngle(idx))
                Next
            End If
            ' sliceCount starts at GetInt(1) and moves with each slice's normal-force sign.
            ' cohesionFactor scales the cohesion term in every numerator.
            sliceCount = BinaryResources.GetInt(1)
            cohesionFactor = BinaryResources.GetDouble(9)
            If Not hasRock Then
                For idx = BinaryResources.GetInt(1) To nSlices - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' The base normal force is the numerator divided by cos α − tan φ·sin α. Once
                    ' that denominator falls below GetDouble(8), sliceCount becomes -1, the
                    ' running total is reset, and no later slice is processed.
                    denominator = Cos(baseAngle(idx)) - Tan(avgFriction(idx)) * Sin(baseAngle(idx))
                    If denominator < BinaryResources.GetDouble(8) Then
                        sliceCount = -1
                        totalForce = BinaryResources.GetDouble(8)
                        Exit For
                    End If
                    ' The numerator is the loads plus weight, less the vertical part of the base
                    ' water force, plus that of the surface water force, plus the cohesion term
                    ' scaled by sin α. Dividing gives N, and the seismic term W·kh·|sin α| is then
                    ' added.
                    numerator = loadA(idx) + loadB(idx) + weight(idx) - baseWaterForce(idx) * Abs(Cos(baseAngle(idx))) + surfaceWaterForce(idx) * Abs(Cos(surfaceAngle(idx))) + cohesionFactor * avgCohesion(idx) * baseLength(idx) * Sin(baseAngle(idx))
                    normalForce(idx) = numerator / denominator
                    normalForce(idx) += weight(idx) * horizontalFactor * Abs(Sin(baseAngle(idx)))
                    ' A positive N adds GetInt(0) to sliceCount; a negative N is clamped to
                    ' GetDouble(8) and subtracts the same step, so sliceCount reflects positive
                    ' slices against clamped ones.
                    If normalForce(idx) > BinaryResources.GetDouble(8) Then
                        sliceCount += BinaryResources.GetInt(0)
                    End If
                    If normalForce(idx) < BinaryResources.GetDouble(8) Then
                        normalForce(idx) = BinaryResources.GetDouble(8)
                        sliceCount -= BinaryResources.GetInt(0)
                    End If
                    ' Shear resistance is N·tan φ plus cohesion times base length, reduced by the
                    ' seismic W·kh·|cos α| term. The slice force then combines N and S through sin
                    ' α and cos α.
                    shearForce(idx) = normalForce(idx) * Tan(avgFriction(idx)) + avgCohesion(idx) * baseLength(idx)
                    shearForce(idx) += -weight(idx) * horizontalFactor * Abs(Cos(baseAngle(idx)))
                    force = normalForce(idx) * Sin(baseAngle(idx)) + shearForce(idx) * Cos(baseAngle(idx))
                    ' The water term is the later-side water line plus base water force times sin
                    ' α, minus the earlier-side water line and the surface water term signed by
                    ' direction. It is rounded to GetInt(19) digits.
                    waterForce = Round(waterLineNext(idx) + baseWaterForce(idx) * Sin(baseAngle(idx)) - waterLine(idx) - surfaceWaterForce(idx) * Sin(surfaceAngle(idx)) * direction, BinaryResources.GetInt(19))
                    force = force + waterForce
                    ' For direction GetInt(0), a slice force is floored at GetDouble(8); for -1
                    ' its magnitude is taken; other values add the force unchanged.
                    If direction = BinaryResources.GetInt(0) Then
                        force = Max(force, BinaryResources.GetDouble(8))
                    ElseIf direction = -1 Then
                        force = Abs(force)
                    End If
                    totalForce = totalForce + force
                Next
            Else
                ' This branch mirrors the loop above, except that rock slices refine N
                ' iteratively.
                For idx = BinaryResources.GetInt(1) To nSlices - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    denominator = Cos(baseAngle(idx)) - Tan(avgFriction(idx)) * Sin(baseAngle(idx))
                    If denominator < BinaryResources.GetDouble(8) Then
                        sliceCount = -1
                        totalForce = BinaryResources.GetDouble(8)
                        Exit For
                    End If
                    ' Non-rock slices in this branch keep the closed-form N without iteration.
                    If Not isRock(idx) Then
                        numerator = loadA(idx) + loadB(idx) + weight(idx) - baseWaterForce(idx) * Abs(Cos(baseAngle(idx))) + surfaceWaterForce(idx) * Abs(Cos(surfaceAngle(idx))) + cohesionFactor * avgCohesion(idx) * baseLength(idx) * Sin(baseAngle(idx))
                        normalForce(idx) = numerator / denominator
                        normalForce(idx) += weight(idx) * horizontalFactor * Abs(Sin(baseAngle(idx)))
                    Else
                        numerator = loadA(idx) + loadB(idx) + weight(idx) - baseWaterForce(idx) * Abs(Cos(baseAngle(idx))) + surfaceWaterForce(idx) * Abs(Cos(surfaceAngle(idx))) + cohesionFactor * avgCohesion(idx) * baseLength(idx) * Sin(baseAngle(idx))
                        normalForce(idx) = numerator / denominator
                        normalForce(idx) += weight(idx) * horizontalFactor * Abs(Sin(baseAngle(idx)))
                        ' Each pass turns N into a base stress N / baseLength and refreshes the
                        ' slice's friction and cohesion through SetFrictionAndCohesion. It then
                        ' recomputes N with the denominator found before the loop. Iteration stops
                        ' once iter passes GetInt(21) or N changes by less than GetDouble(69)
                        ' times |previous N|.
                        maxIter = BinaryResources.GetInt(21)
                        iter = BinaryResources.GetInt(1)
                        Do
                            previousNormal = normalForce(idx)
                            normalStress = normalForce(idx) / baseLength(idx)
                            ShearStrength.SetFrictionAndCohesion(soils(idx), normalStress, codeSet.Cases(BinaryResources.GetInt(1)).F_Su, avgFriction(idx), avgCohesion(idx))
                            numerator = loadA(idx) + loadB(idx) + weight(idx) - baseWaterForce(idx) * Abs(Cos(baseAngle(idx))) + surfaceWaterForce(idx) * Abs(Cos(surfaceAngle(idx))) + cohesionFactor * avgCohesion(idx) * baseLength(idx) * Sin(baseAngle(idx))
                            normalForce(idx) = numerator / denominator
                            normalForce(idx) += weight(idx) * horizontalFactor * Abs(Sin(baseAngle(idx)))
                            If iter > maxIter Then
                                Exit Do
                            End If
                            stressValue = Abs(BinaryResources.GetDouble(69) * previousNormal)
                            If GeometryHelpers.VAL_IsWithinTolerance(normalForce(idx), previousNormal, stressValue) Then
                                Exit Do
                            End If
                            iter += BinaryResources.GetInt(0)
                        Loop
                    End If
                    If normalForce(idx) > BinaryResources.GetDouble(8) Then
                        sliceCount += BinaryResources.GetInt(0)
                    End If
                    If normalForce(idx) < BinaryResources.GetDouble(8) Then
                        normalForce(idx) = BinaryResources.GetDouble(8)
                        sliceCount -= BinaryResources.GetInt(0)
                    End If
                    shearForce(idx) = normalForce(idx) * Tan(avgFriction(idx)) + avgCohesion(idx) * baseLength(idx)
                    shearForce(idx) += -weight(idx) * horizontalFactor * Abs(Cos(baseAngle(idx)))
                    force = normalForce(idx) * Sin(baseAngle(idx)) + shearForce(idx) * Cos(baseAngle(idx))
                    waterForce = Round(waterLineNext(idx) + baseWaterForce(idx) * Sin(baseAngle(idx)) - waterLine(idx) - surfaceWaterForce(idx) * Sin(surfaceAngle(idx)) * direction, BinaryResources.GetInt(19))
                    force = force + waterForce
                    If direction = BinaryResources.GetInt(0) Then
                        force = Max(force, BinaryResources.GetDouble(8))
                    ElseIf direction = -1 Then
                        force = Abs(force)
                    End If
                    totalForce = totalForce + force
                Next
            End If
        End If

        ' On every path, including the -1 abort, the returned total is never below GetDouble(8).
        totalForce = Max(totalForce, BinaryResources.GetDouble(8))
        Return totalForce
    End Function

End Module
