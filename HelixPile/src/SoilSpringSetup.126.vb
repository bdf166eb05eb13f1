Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Takes its layers from sourceBoring, adjusted per stage for the section's soil zones at
        ''' the wall x-coordinate RES.x. The left pass fills the active springs for every stage,
        ''' then the right pass fills the passive springs, and the flag pass runs last. Yb here is
        ''' computed with CountryLookup.Project3D, not with a passed project.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStandardProp_BASE_WithZones(ByRef sourceBoring As BoringHelpers.Boring, ByRef solver As WallSolver, ByRef stages As List(Of StageSettings), ByRef flow As FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef section As SummaryTableBuilder.DesignSection, ByRef setActivation As Boolean, ByRef mode As Integer)
            Dim i As Integer
            Dim j As Integer
            ' Index of the last stage. The flag loop below runs from 0 to it inclusive, so with 3
            ' stages it visits j = 0, 1 and 2.
            Dim TotBoring_Up As Integer = stages.Count - 1
            Dim LeftLevel As Double
            Dim RightLevel As Double
            ' Working boring reused for every stage and for both sides. It is refilled from
            ' sourceBoring before each use.
            Dim LeftRight_LoType As New BoringHelpers.Boring(False, False)

            Dim stageIndex As Integer
            ' stageIndex counts stages, not wall sides. It is passed as the stage index.
            For stageIndex = 0 To stages.Count - 1
                ' Refilling before every stage means this stage's zone adjustment starts from the
                ' source layers, not from the previous stage's adjusted boring.
                sourceBoring.CopyTo(LeftRight_LoType, False, False)
                ' Adjusts the working boring for the soil zones that apply to this stage at the
                ' wall x-coordinate, using soilLayers for the soil data.
                SoilModel.SoilZone.AdjustBoringForZones(LeftRight_LoType, stageIndex, solver.RES.x, soilLayers, section.SoilZones)
                ' Writes the ActiveSpringsA/B entries for slot stageIndex at every node from the
                ' adjusted boring.
                Setup_LeftSoilSpringsStandardOneStage(LeftRight_LoType, solver, soilLayers, stageIndex, section)
            Next

            ' Same per-stage copy and zone adjustment, this time feeding the right-side routine
            ' that writes PassiveSpringsA/B.
            For stageIndex = 0 To stages.Count - 1
                sourceBoring.CopyTo(LeftRight_LoType, False, False)
                SoilModel.SoilZone.AdjustBoringForZones(LeftRight_LoType, stageIndex, solver.RES.x, soilLayers, section.SoilZones)
                Setup_RightSoilSpringsStandardOneStage(LeftRight_LoType, solver, soilLayers, stageIndex, section)
            Next


            ' For each stage, sets the IsActive and v flags of every node's four springs, using
            ' the stage's ground surface elevation and water levels.
            For j = 0 To TotBoring_Up
                Dim m1 As Integer = stages(j).LeftSurface.GetUpperBound(0)
                ' Default water levels: Z for the left side (active springs) and PrimaryValue for
                ' the right side (passive springs).
                LeftLevel = stages(j).WaterData.Z
                RightLevel = stages(j).WaterData.PrimaryValue
                ' With a custom water line, both sides take the same level (the line's elevation
                ' at the wall x-coordinate), which replaces both defaults.
                If stages(j).WaterData.UseWaterLine = True Then
                    LeftLevel = stages(j).WaterData.CustomSurface.Y_Surface(solver.RES.x)
                    RightLevel = stages(j).WaterData.CustomSurface.Y_Surface(solver.RES.x)
                End If

                ' Yb is the ground surface elevation for stage j at the wall x-coordinate. It is
                ' the threshold for the activation flags below.
                Dim Yb = SurfaceCalculations.Y_SurfaceGeneral(j, solver.RES.x, section, CountryLookup.Project3D)
                ' Node indices run from 0 to NodeCount() inclusive, the same range the spring
                ' setup routines fill.
                For i = 0 To solver.NodeCount()
                    ' When setActivation is False the IsActive flags keep whatever they held. Only
                    ' the water flags v further down are rewritten.
                    If setActivation = True Then
                        'CASE 2-3
                        If solver.RES.EL(i) < Yb Then
                            'set active
                            solver.ActiveSpringsA(i).IsActive(j) = True
                            solver.ActiveSpringsB(i).IsActive(j) = True
                        End If

                        ' Example with Yb = 10: a node at EL 12 has all four springs switched off,
                        ' and a node at EL 8 has all four switched on.
                        If (solver.RES.EL(i) > Yb) Then
                            'set il valore super
                            solver.ActiveSpringsA(i).IsActive(j) = False
                            solver.ActiveSpringsB(i).IsActive(j) = False
                        End If

                        ' A node exactly on the surface keeps only its B springs active. The three
                        ' tests cover disjoint cases, so their order does not change the result.
                        If solver.RES.EL(i) = Yb Then
                            'set il valore super
                            solver.ActiveSpringsA(i).IsActive(j) = False
                            solver.ActiveSpringsB(i).IsActive(j) = True
                        End If

                        'CASE 4-5
                        If solver.RES.EL(i) < Yb Then
                            'set unactive
                            solver.PassiveSpringsA(i).IsActive(j) = True
                            solver.PassiveSpringsB(i).IsActive(j) = True
                        End If

                        ' Passive springs follow the same three-way rule against the same Yb, so
                        ' in this pass a node's passive IsActive flags end up equal to its active
                        ' ones.
                        If (solver.RES.EL(i) > Yb) Then
                            'set il valore super
                            solver.PassiveSpringsA(i).IsActive(j) = False
                            solver.PassiveSpringsB(i).IsActive(j) = False
                        End If

                        If solver.RES.EL(i) = Yb Then
                            'set il valore super
                            solver.PassiveSpringsA(i).IsActive(j) = False
                            solver.PassiveSpringsB(i).IsActive(j) = True
                        End If

                    End If

                    ' The water flag is cleared and then set only for nodes strictly below
                    ' LeftLevel. With LeftLevel 5, a node at EL 4 gets True and a node at EL 5
                    ' stays False.
                    solver.ActiveSpringsA(i).v(j) = False
                    solver.ActiveSpringsB(i).v(j) = False
                    If solver.RES.EL(i) < LeftLevel Then   'then bc hasbeen applied at measured level
                        solver.ActiveSpringsA(i).v(j) = True
                        solver.ActiveSpringsB(i).v(j) = True
                    End If

                    ' Passive springs test against RightLevel instead. With a custom water line
                    ' the two levels are equal, so both sides flag the same nodes.
                    solver.PassiveSpringsA(i).v(j) = False
                    solver.PassiveSpringsB(i).v(j) = False
                    If solver.RES.EL(i) < RightLevel Then   'then bc hasbeen applied at measured level
                        solver.PassiveSpringsA(i).v(j) = True
                        solver.PassiveSpringsB(i).v(j) = True
                    End If
                Next

            Next

        End Sub

        Public Shared Sub SetUp_SoilSpringStandardPropCustomLayerLines(ByVal sourceBoring As BoringHelpers.Boring, ByRef solver As WallSolver, ByRef stages As List(Of StageSettings), ByRef flow As FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef section As SummaryTableBuilder.DesignSection, ByRef setActivation As Boolean, ByRef mode As Integer, ByRef wall As RetainingWall, ByRef project As ProjectModel)

            Dim NodeIdx As Integer
            Dim BoringIdx As Integer
            Dim Nstrati As Integer
            Dim LastPoint As Integer
            Dim LeftLevel As Double
            Dim RightLevel As Double

            'LEFT SIDE
            Dim FreeFieldBoring As New BoringHelpers.Boring(False, False)
            ' FreeFieldBoring starts as a copy of sourceBoring and is then handed to
            ' GenerateEquivalentBoringAtX as its target boring.
            sourceBoring.CopyTo(FreeFieldBoring, False, False)

            'set equivalent boring for free-field reduction
            Nstrati = FreeFieldBoring.Nlayers() 'Effettua la separazione delle singole layers


            ' Index of the last stage, for the inclusive flag loop below.
            Dim TotBoring_Up As Integer = stages.Count - 1

            ' Builds the equivalent boring at the wall x-coordinate from the first surface line.
            ' The right side later repeats this call with identical arguments.
            section.SurfaceLines(0).GenerateEquivalentBoringAtX(0, solver.RES.x, section, FreeFieldBoring, soilLayers, project)

            ' The same FreeFieldBoring is passed for every stage, so each stage slot of the active
            ' springs receives the same layers.
            For BoringIdx = 0 To stages.Count - 1    'Itera attraverso ciascun sondaggio
                Setup_LeftSoilSpringsStandardOneStage(FreeFieldBoring, solver, soilLayers, BoringIdx, section)
            Next


            'greenfield
            section.SurfaceLines(0).GenerateEquivalentBoringAtX(0, solver.RES.x, section, FreeFieldBoring, soilLayers, project)

            Nstrati = FreeFieldBoring.Nlayers() 'Determina il numero di strati totali

            ' Right pass over all stages with the regenerated boring, filling PassiveSpringsA/B.
            For BoringIdx = 0 To stages.Count - 1    'Itera attraverso ciascun sondaggio
                Setup_RightSoilSpringsStandardOneStage(FreeFieldBoring, solver, soilLayers, BoringIdx, section)
            Next


            'NODAL SURFACE BCS
            For BoringIdx = 0 To TotBoring_Up
                LastPoint = stages(BoringIdx).LeftSurface.GetUpperBound(0)
                ' Water levels as in the zone-based routine: Z on the left and PrimaryValue on the
                ' right. Both are replaced by the custom water line's elevation at x when
                ' UseWaterLine is True.
                LeftLevel = stages(BoringIdx).WaterData.Z
                RightLevel = stages(BoringIdx).WaterData.PrimaryValue
                If stages(BoringIdx).WaterData.UseWaterLine = True Then
                    LeftLevel = stages(BoringIdx).WaterData.CustomSurface.Y_Surface(solver.RES.x)
                    RightLevel = stages(BoringIdx).WaterData.CustomSurface.Y_Surface(solver.RES.x)
                End If

                ' Ground surface elevation for this stage at the wall x-coordinate, computed here
                ' with the passed project.
                Dim Yb = SurfaceCalculations.Y_SurfaceGeneral(BoringIdx, solver.RES.x, section, project)

                ' Same inclusive node range, 0 to NodeCount(), as the spring setup.
                For NodeIdx = 0 To solver.NodeCount()
                    ' Activation flags change only when setActivation is True. The v flags below
                    ' are rewritten on every call.
                    If setActivation = True Then
                        'CASE 2-3
                        If solver.RES.EL(NodeIdx) < Yb Then
                            'set active
                            solver.ActiveSpringsA(NodeIdx).IsActive(BoringIdx) = True
                            solver.ActiveSpringsB(NodeIdx).IsActive(BoringIdx) = True
                        End If

                        ' Nodes above Yb lose both active springs. Nodes below Yb were switched on
                        ' by the test just before.
                        If solver.RES.EL(NodeIdx) > Yb Then
                            'set il valore super
                            solver.ActiveSpringsA(NodeIdx).IsActive(BoringIdx) = False
                            solver.ActiveSpringsB(NodeIdx).IsActive(BoringIdx) = False
                        End If

                        ' A node sitting exactly on Yb ends with only B on.
                        If solver.RES.EL(NodeIdx) = Yb Then
                            'set il valore super
                            solver.ActiveSpringsA(NodeIdx).IsActive(BoringIdx) = False
                            solver.ActiveSpringsB(NodeIdx).IsActive(BoringIdx) = True
                        End If

                        'CASE 4-5
                        If solver.RES.EL(NodeIdx) < Yb Then
                            'set unactive
                            solver.PassiveSpringsA(NodeIdx).IsActive(BoringIdx) = True
                            solver.PassiveSpringsB(NodeIdx).IsActive(BoringIdx) = True
                        End If

                        ' Passive flags mirror the active ones for the same node and the same Yb.
                        If (solver.RES.EL(NodeIdx) > Yb) Then
                            'set il valore super
                            solver.PassiveSpringsA(NodeIdx).IsActive(BoringIdx) = False
                            solver.PassiveSpringsB(NodeIdx).IsActive(BoringIdx) = False
                        End If

                        If solver.RES.EL(NodeIdx) = Yb Then
                            'set il valore super
                            solver.PassiveSpringsA(NodeIdx).IsActive(BoringIdx) = False
                            solver.PassiveSpringsB(NodeIdx).IsActive(BoringIdx) = True
                        End If
                    End If

                    ' Active-side water flags are True only strictly below LeftLevel, so a node
                    ' level with the water stays False.
                    solver.ActiveSpringsA(NodeIdx).v(BoringIdx) = False
                    solver.ActiveSpringsB(NodeIdx).v(BoringIdx) = False
                    If solver.RES.EL(NodeIdx) < LeftLevel Then   'then bc hasbeen applied at measured level
                        solver.ActiveSpringsA(NodeIdx).v(BoringIdx) = True
                        solver.ActiveSpringsB(NodeIdx).v(BoringIdx) = True
                    End If

                    ' Passive-side water flags use RightLevel under the same strict rule.
                    solver.PassiveSpringsA(NodeIdx).v(BoringIdx) = False
                    solver.PassiveSpringsB(NodeIdx).v(BoringIdx) = False
                    If solver.RES.EL(NodeIdx) < RightLevel Then   'then bc hasbeen applied at measured level
                        solver.PassiveSpringsA(NodeIdx).v(BoringIdx) = True
                        solver.PassiveSpringsB(NodeIdx).v(BoringIdx) = True
                    End If

                Next
            Next
        End Sub

        Public Shared Sub SetUp_SoilSpringStandardPropCustomLayerLines_WitZones(ByVal sourceBoring As BoringHelpers.Boring, ByRef solver As WallSolver, ByRef stages As List(Of StageSettings), ByRef flow As FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef section As SummaryTableBuilder.DesignSection, ByRef setActivation As Boolean, ByRef mode As Integer, ByRef wall As RetainingWall, ByRef project As ProjectModel)

            Dim BoringIdx As Integer
            Dim NodeIdx As Integer
            Dim Nstrati As Integer
            Dim LeftLevel As Double
            Dim RightLevel As Double

            'LEFT SIDE
            Dim FreeFieldBoring As New BoringHelpers.Boring(False, False)
            sourceBoring.CopyTo(FreeFieldBoring, False, False)

            'set equivalent boring for free-field reduction
            Nstrati = FreeFieldBoring.Nlayers() 'Effettua la separazione delle singole layers


            ' Last stage index, for the inclusive flag loop.
            Dim TotBoring_Up As Integer = stages.Count - 1

            ' MyOriginalPair keeps the unadjusted equivalent boring, so every stage can start from
            ' it.
            Dim MyOriginalPair As New BoringHelpers.Boring(False, False)

            'SAME AS BEFORE BUT WITH NEW LEFTZONEADJUSTION
            section.SurfaceLines(0).GenerateEquivalentBoringAtX(0, solver.RES.x, section, MyOriginalPair, soilLayers, project)

            Dim stageIndex As Integer
            For stageIndex = 0 To stages.Count - 1    'Itera attraverso ciascun sondaggio
                ' Copying from MyOriginalPair each stage keeps zone adjustments from building up
                ' across stages. The adjusted copy lives in FreeFieldBoring only until the next
                ' stage.
                MyOriginalPair.CopyTo(FreeFieldBoring, False, False)
                SoilModel.SoilZone.AdjustBoringForZones(FreeFieldBoring, stageIndex, solver.RES.x, soilLayers, section.SoilZones)
                Setup_LeftSoilSpringsStandardOneStage(FreeFieldBoring, solver, soilLayers, stageIndex, section)
            Next


            ' Rebuilds the equivalent boring with the same arguments before the right-side pass,
            ' so that pass starts from a freshly built boring.
            section.SurfaceLines(0).GenerateEquivalentBoringAtX(0, solver.RES.x, section, MyOriginalPair, soilLayers, project)

            For stageIndex = 0 To stages.Count - 1    'Itera attraverso ciascun sondaggio
                MyOriginalPair.CopyTo(FreeFieldBoring, False, False)
                ' Same per-stage zone adjustment, now feeding the passive springs.
                SoilModel.SoilZone.AdjustBoringForZones(FreeFieldBoring, stageIndex, solver.RES.x, soilLayers, section.SoilZones)
                Setup_RightSoilSpringsStandardOneStage(FreeFieldBoring, solver, soilLayers, stageIndex, section)
            Next




            'NODAL SURFACE BCS
            For BoringIdx = 0 To TotBoring_Up

                Dim m1 As Integer = stages(BoringIdx).LeftSurface.GetUpperBound(0)
                ' Default left and right water levels. Both are replaced by the custom water
                ' line's elevation at x when UseWaterLine is True.
                LeftLevel = stages(BoringIdx).WaterData.Z
                RightLevel = stages(BoringIdx).WaterData.PrimaryValue
                If stages(BoringIdx).WaterData.UseWaterLine = True Then
                    LeftLevel = stages(BoringIdx).WaterData.CustomSurface.Y_Surface(solver.RES.x)
                    RightLevel = stages(BoringIdx).WaterData.CustomSurface.Y_Surface(solver.RES.x)
                End If

                ' Yb, the stage's ground surface at the wall x-coordinate, sorts nodes into three
                ' groups: above (springs off), exactly on (B only) and below (both on).
                Dim Yb = SurfaceCalculations.Y_SurfaceGeneral(BoringIdx, solver.RES.x, section, project)
                For NodeIdx = 0 To solver.NodeCount()
                    ' IsActive flags are touched only when setActivation is True.
                    If setActivation = True Then
                        'CASE 2-3
                        If solver.RES.EL(NodeIdx) < Yb Then
                            'set unactive
                            solver.ActiveSpringsA(NodeIdx).IsActive(BoringIdx) = True
                            solver.ActiveSpringsB(NodeIdx).IsActive(BoringIdx) = True
                        End If

                        If (solver.RES.EL(NodeIdx) > Yb) Then
                            'set il valore super
                            solver.ActiveSpringsA(NodeIdx).IsActive(BoringIdx) = False
                            solver.ActiveSpringsB(NodeIdx).IsActive(BoringIdx) = False
                        End If

                        ' Equality is an exact Double comparison, so only nodes whose elevation
                        ' equals Yb to the last bit take this branch.
                        If solver.RES.EL(NodeIdx) = Yb Then
                            'set il valore super
                            solver.ActiveSpringsA(NodeIdx).IsActive(BoringIdx) = False
                            solver.ActiveSpringsB(NodeIdx).IsActive(BoringIdx) = True
                        End If

                        'CASE 4-5

                        If solver.RES.EL(NodeIdx) < Yb Then
                            'set unactive
                            solver.PassiveSpringsA(NodeIdx).IsActive(BoringIdx) = True
                            solver.PassiveSpringsB(NodeIdx).IsActive(BoringIdx) = True
                        End If

                        ' Passive flags follow the same rule against Yb.
                        If (solver.RES.EL(NodeIdx) > Yb) Then
                            'set il valore super
                            solver.PassiveSpringsA(NodeIdx).IsActive(BoringIdx) = False
                            solver.PassiveSpringsB(NodeIdx).IsActive(BoringIdx) = False
                        End If

                        If solver.RES.EL(NodeIdx) = Yb Then
                            'set il valore super
                            solver.PassiveSpringsA(NodeIdx).IsActive(BoringIdx) = False
                            solver.PassiveSpringsB(NodeIdx).IsActive(BoringIdx) = True
                        End If
                    End If

                    ' Water flags are cleared and set again on every call, whatever setActivation
                    ' is. They are True only strictly below LeftLevel.
                    solver.ActiveSpringsA(NodeIdx).v(BoringIdx) = False
                    solver.ActiveSpringsB(NodeIdx).v(BoringIdx) = False
                    If solver.RES.EL(NodeIdx) < LeftLevel Then   'then bc hasbeen applied at measured level
                        solver.ActiveSpringsA(NodeIdx).v(BoringIdx) = True
                        solver.ActiveSpringsB(NodeIdx).v(BoringIdx) = True
                    End If

                    ' Passive-side water flags use RightLevel.
                    solver.PassiveSpringsA(NodeIdx).v(BoringIdx) = False
                    solver.PassiveSpringsB(NodeIdx).v(BoringIdx) = False
                    If solver.RES.EL(NodeIdx) < RightLevel Then   'then bc hasbeen applied at measured level
                        solver.PassiveSpringsA(NodeIdx).v(BoringIdx) = True
                        solver.PassiveSpringsB(NodeIdx).v(BoringIdx) = True
                    End If

                Next
            Next
        End Sub

        ''' <summary>
        ''' Fills the left-side springs, ActiveSpringsA and ActiveSpringsB, of every node for one
        ''' stage from layerBoring's layers and the soil data in soilLayers. A single layer is
        ''' applied the same way to both sets. With several layers, A and B are filled in separate
        ''' passes that assign each node to a layer by elevation; the passes differ only at exact
        ''' layer boundaries.
        ''' </summary>
        Public Shared Sub Setup_LeftSoilSpringsStandardOneStage(ByRef layerBoring As BoringHelpers.Boring, ByRef solver As WallSolver, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection)

            ' Layer count. Layers are indexed from 1, so Layers(1) is the first layer met from the
            ' top and Layers(Nstrati) the last.
            Dim Nstrati As Integer = layerBoring.Nlayers()
            Dim i As Integer
            Dim j As Integer = 1
            Dim ForceFactor As Double = BinaryResources.GetDouble(86)
            Dim LengthFactor As Double = BinaryResources.GetDouble(305)
            ' ForceFactor and LengthFactor are derived from resource constants and the project's w
            ' and z. Unit weights, kReese and cohesion are scaled by them below.
            ForceFactor = BinaryResources.GetDouble(9) / section.ProjectInfo.w
            LengthFactor = section.ProjectInfo.z ^ BinaryResources.GetDouble(11)
            With solver

                ' With Nstrati of 0 neither case matches, and no spring is written for this stage.
                Select Case Nstrati

                    Case 1
                        ' The Try wraps the whole node loop. An exception at one node shows a
                        ' message box and leaves that node and every later node unwritten for this
                        ' stage.
                        Try

                            For i = 0 To solver.NodeCount()

                                ' j stays 1 here, so every node takes the single layer's soil.
                                .ActiveSpringsA(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex  'Set default index

                                .ActiveSpringsB(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex  'Set default index

                                .ActiveSpringsA(i).d(stage) = 1
                                .ActiveSpringsB(i).d(stage) = 1

                                ' B's friction angle (converted to radians) and its cohesion are
                                ' set first; A copies them further down.
                                .ActiveSpringsB(i).e(stage) = GeometryHelpers.ToRadians(soilLayers(layerBoring.Layers(j).SoilTypeIndex).FrictionAngle) 'load elementary friction angle

                                .ActiveSpringsB(i).c(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).Cohesion * ForceFactor

                                ' nqq takes IsUndrained only for SoilType 1. Any other soil type
                                ' gets False.
                                If Not soilLayers(layerBoring.Layers(j).SoilTypeIndex).SoilType = 1 Then
                                    .ActiveSpringsA(i).nqq(stage) = False
                                    .ActiveSpringsB(i).nqq(stage) = False
                                Else
                                    .ActiveSpringsA(i).nqq(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).IsUndrained
                                    .ActiveSpringsB(i).nqq(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).IsUndrained
                                End If
                                ' Unit weights are divided by ForceFactor, whereas cohesion above
                                ' is multiplied by it.
                                .ActiveSpringsA(i).f(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightTotal / ForceFactor 'Load first boring total specific weight
                                .ActiveSpringsA(i).g(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightDry / ForceFactor 'Load first boring dry specific weight
                                .ActiveSpringsA(i).e50(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                                ' kReese is divided by ForceFactor and multiplied by LengthFactor,
                                ' which is the project z raised to a resource exponent.
                                .ActiveSpringsA(i).k(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).kReese / ForceFactor * LengthFactor ''kReese in N/cm3 ->t/m2 =N_41_125*t/cm3/(t/cm2)

                                ' OCR is written to element 0, not to the stage slot, so each
                                ' stage's call writes the same entry.
                                .ActiveSpringsA(i).OCR(0) = layerBoring.Layers(j).OCR
                                .ActiveSpringsA(i).Ko(stage) = layerBoring.Layers(j).Ko
                                ' A takes B's drained friction angle and cohesion here. The
                                ' undrained overrides below come after this copy, so the copy
                                ' cannot undo them.
                                .ActiveSpringsA(i).e(stage) = .ActiveSpringsB(i).e(stage)
                                .ActiveSpringsA(i).c(stage) = .ActiveSpringsB(i).c(stage)


                                ' B then mirrors A's weights, stiffnesses and Ko, so in the
                                ' single-layer case both sets hold the same drained values.
                                .ActiveSpringsB(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex  'Set default index
                                .ActiveSpringsB(i).f(stage) = .ActiveSpringsA(i).f(stage) 'Load first boring total specific weight
                                .ActiveSpringsB(i).g(stage) = .ActiveSpringsA(i).g(stage) 'Load first boring dry specific weight
                                .ActiveSpringsB(i).e50(stage) = .ActiveSpringsA(i).e50(stage)
                                .ActiveSpringsB(i).k(stage) = .ActiveSpringsA(i).k(stage)

                                .ActiveSpringsB(i).OCR(0) = layerBoring.Layers(j).OCR
                                .ActiveSpringsB(i).Ko(stage) = .ActiveSpringsA(i).Ko(stage)
                                .ActiveSpringsB(i).e(stage) = .ActiveSpringsA(i).e(stage)

                                ' Both Poisson arrays get the same layer value.
                                .PressureAu(i) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).PoissonRatio
                                .PressureAv(i) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).PoissonRatio

                                .ActiveSpringsA(i).i = soilLayers(layerBoring.Layers(j).SoilTypeIndex).InterfaceFriction
                                .ActiveSpringsB(i).i = soilLayers(layerBoring.Layers(j).SoilTypeIndex).InterfaceFriction

                                .ActiveSpringsA(i).Kx(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).ShearStiffnessZ
                                .ActiveSpringsB(i).Kx(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).ShearStiffnessZ

                                ' For SoilType 1, the stage's UndrainedAnalysis chooses the
                                ' override. Case 0 keeps the drained values, case 1 replaces
                                ' friction angle and cohesion at every node, and case 2 replaces
                                ' them only where nqq is True, that is, where the soil is flagged
                                ' IsUndrained.
                                If soilLayers(layerBoring.Layers(j).SoilTypeIndex).SoilType = 1 Then
                                    Select Case section.Stages(stage).UndrainedAnalysis
                                        Case 0
                                            'scarichi confinato
                                        Case 1
                                            'Holmberg
                                            .ActiveSpringsA(i).e(stage) = BinaryResources.GetDouble(8)
                                            .ActiveSpringsA(i).c(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UndrainedShearStrength * ForceFactor
                                        Case 2
                                            'Romo
                                            If .ActiveSpringsA(i).nqq(stage) = True Then
                                                .ActiveSpringsA(i).e(stage) = BinaryResources.GetDouble(8)
                                                .ActiveSpringsA(i).c(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UndrainedShearStrength * ForceFactor
                                            Else
                                                'continua come prima
                                            End If
                                    End Select
                                End If

                                ' The same override for B. Since A and B share nqq in this branch,
                                ' both sets end with the same values.
                                If soilLayers(layerBoring.Layers(j).SoilTypeIndex).SoilType = 1 Then
                                    Select Case section.Stages(stage).UndrainedAnalysis
                                        Case 0
                                            'scarichi confinato
                                            'lafine
                                        Case 1
                                            'Holmberg
                                            .ActiveSpringsB(i).e(stage) = BinaryResources.GetDouble(8)
                                            .ActiveSpringsB(i).c(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UndrainedShearStrength * ForceFactor

                                        Case 2
                                            'Romo
                                            If .ActiveSpringsB(i).nqq(stage) = True Then
                                                .ActiveSpringsB(i).e(stage) = BinaryResources.GetDouble(8)
                                                .ActiveSpringsB(i).c(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UndrainedShearStrength * ForceFactor

                                            Else
                                                'continua come prima
                                            End If
                                    End Select
                                End If

                            Next

                        Catch ex As Exception
                            ' Shows the exception text under a configuration caption. Execution
                            ' then goes on after the Select; nothing is rethrown.
                            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(904)))
                        End Try

                    ' Several layers: B and A are filled in two separate passes, each walking the
                    ' layers from the top with its own counter j.
                    Case Is > 1

                        ' j starts at the first layer and, within the pass, never decreases.
                        j = 1
                        For i = 0 To solver.NodeCount()

                            If (j + 1) <= Nstrati Then
                                If solver.RES.EL(i) < layerBoring.Layers(j).EL And solver.RES.EL(i) > layerBoring.Layers(j + 1).EL Then

                                    j = j
                                End If
                                ' A node at or below the next layer's top moves to that layer. j
                                ' never goes back and may pass several layers per node, so
                                ' nodes are read from the top down and layers in descending EL.
                                Do While j + 1 <= Nstrati AndAlso solver.RES.EL(i) <= layerBoring.Layers(j + 1).EL : j = j + 1 : Loop
                            End If
                            ' Keeps j between 1 and Nstrati. The loop above already stops at
                            ' Nstrati.
                            j = Math.Min(j, Nstrati)

                            'CASE 2-3
                            If soilLayers(layerBoring.Layers(j).SoilTypeIndex).SoilType = 1 Then .ActiveSpringsB(i).nqq(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).IsUndrained

                            .ActiveSpringsB(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex 'Set default index
                            ' d records the layer number chosen for the node, so a node placed in
                            ' the third layer gets d = 3.
                            .ActiveSpringsB(i).d(stage) = j
                            ' Friction angle converted to radians, as in the single-layer case.
                            .ActiveSpringsB(i).e(stage) = GeometryHelpers.ToRadians(soilLayers(layerBoring.Layers(j).SoilTypeIndex).FrictionAngle) 'load elementary friction angle

                            .ActiveSpringsB(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex 'Set default index
                            ' Same scaling as the single-layer case: weights are divided by
                            ' ForceFactor, and kReese is divided by ForceFactor and multiplied by
                            ' LengthFactor.
                            .ActiveSpringsB(i).f(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightTotal / ForceFactor 'Load first boring total specific weight
                            .ActiveSpringsB(i).g(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightDry / ForceFactor 'Load first boring dry specific weight
                            .ActiveSpringsB(i).e50(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                            .ActiveSpringsB(i).k(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).kReese / ForceFactor * LengthFactor ''kReese in N/cm3 ->t/m2 =N_41_125*t/cm3/(t/cm2)

                            .ActiveSpringsB(i).OCR(0) = layerBoring.Layers(j).OCR
                            .ActiveSpringsB(i).Ko(stage) = layerBoring.Layers(j).Ko

                            .ActiveSpringsB(i).i = soilLayers(layerBoring.Layers(j).SoilTypeIndex).InterfaceFriction

                            .ActiveSpringsB(i).Kx(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).ShearStiffnessZ


                            ' The B pass writes the PressureAv entry for the node.
                            .PressureAv(i) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).PoissonRatio

                        Next

                        'CASE 1
                        j = 1
                        ' Second pass, for A. Its loop test is strict, so a node exactly on a
                        ' layer top stays in the upper layer, whereas the B pass moved it down.
                        For i = 0 To solver.NodeCount()

                            If (j + 1) <= Nstrati Then

                                If solver.RES.EL(i) < layerBoring.Layers(j).EL And (solver.RES.EL(i) >= layerBoring.Layers(j + 1).EL) = True Then

                                    j = j
                                End If
                                ' Example with layer tops at 0, -5 and -10: a node at EL -5 gets
                                ' layer 1 for A but layer 2 for B. A node at -7 gets layer 2 in
                                ' both passes, and a node at -12 gets layer 3.
                                Do While j + 1 <= Nstrati AndAlso solver.RES.EL(i) < layerBoring.Layers(j + 1).EL : j = j + 1 : Loop

                            End If
                            j = Math.Min(j, Nstrati)

                            .ActiveSpringsA(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex 'Set default index
                            .ActiveSpringsA(i).d(stage) = j

                            .ActiveSpringsA(i).e(stage) = GeometryHelpers.ToRadians(soilLayers(layerBoring.Layers(j).SoilTypeIndex).FrictionAngle) 'load elementary friction angle


                            ' Unlike the B pass, A's nqq is set to False for soil types other than
                            ' 1.
                            If Not soilLayers(layerBoring.Layers(j).SoilTypeIndex).SoilType = 1 Then
                                .ActiveSpringsA(i).nqq(stage) = False
                            Else
                                .ActiveSpringsA(i).nqq(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).IsUndrained
                            End If


                            .ActiveSpringsA(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex 'Set default index

                            .ActiveSpringsA(i).f(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightTotal / ForceFactor 'Load first boring total specific weight
                            .ActiveSpringsA(i).g(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightDry / ForceFactor 'Load first boring dry specific weight
                            .ActiveSpringsA(i).e50(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                            ' Same kReese conversion as the B pass, so A and B differ only where
                            ' the two passes chose different layers.
                            .ActiveSpringsA(i).k(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).kReese / ForceFactor * LengthFactor ''kReese in N/cm3 ->t/m2 =N_41_125*t/cm3/(t/cm2)

                            .ActiveSpringsA(i).OCR(0) = layerBoring.Layers(j).OCR
                            .ActiveSpringsA(i).Ko(stage) = layerBoring.Layers(j).Ko

                            .ActiveSpringsA(i).i = soilLayers(layerBoring.Layers(j).SoilTypeIndex).InterfaceFriction

                            .ActiveSpringsA(i).Kx(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).ShearStiffnessZ

                        Next

                End Select

            End With
        End Sub

        ''' <summary>
        ''' Right-side counterpart that fills PassiveSpringsA and PassiveSpringsB, using the same
        ''' layer search and unit scaling as the left routine. It writes weights, e50, kReese, OCR,
        ''' Ko, shear stiffness, Poisson ratio and interface friction per node.
        ''' </summary>
        Public Shared Sub Setup_RightSoilSpringsStandardOneStage(ByRef layerBoring As BoringHelpers.Boring, ByRef solver As WallSolver, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection)

            Dim Nstrati As Integer = layerBoring.Nlayers()
            Dim ForceFactor As Double = BinaryResources.GetDouble(86)
            Dim LengthFactor As Double = BinaryResources.GetDouble(305)
            Dim i As Integer
            Dim j As Integer = 1
            ' Same factor derivation as the left routine, so both sides scale soil data
            ' identically.
            ForceFactor = BinaryResources.GetDouble(9) / section.ProjectInfo.w
            LengthFactor = section.ProjectInfo.z ^ BinaryResources.GetDouble(11)
            With solver

                ' As on the left, Nstrati of 0 writes nothing.
                Select Case Nstrati

                    Case 1
                        ' An exception at any node ends the loop for the remaining nodes and is
                        ' only reported in a message box.
                        Try
                            For i = 0 To solver.NodeCount()

                                .PassiveSpringsA(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex  'Set default index
                                .PassiveSpringsB(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex  'Set default index

                                .PassiveSpringsA(i).d(stage) = 1
                                .PassiveSpringsB(i).d(stage) = 1

                                ' nqq comes from IsUndrained for SoilType 1 and is False
                                ' otherwise, for both passive sets.
                                If Not soilLayers(layerBoring.Layers(j).SoilTypeIndex).SoilType = 1 Then
                                    .PassiveSpringsA(i).nqq(stage) = False
                                    .PassiveSpringsB(i).nqq(stage) = False
                                Else
                                    .PassiveSpringsA(i).nqq(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).IsUndrained
                                    .PassiveSpringsB(i).nqq(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).IsUndrained
                                End If
                                .PassiveSpringsA(i).f(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightTotal / ForceFactor 'Load first boring total specific weight
                                .PassiveSpringsA(i).g(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightDry / ForceFactor 'Load first boring dry specific weight
                                .PassiveSpringsA(i).e50(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                                .PassiveSpringsA(i).k(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).kReese / ForceFactor * LengthFactor ''kReese in N/cm3 ->t/m2 =N_41_125*t/cm3/(t/cm2)

                                .PassiveSpringsA(i).OCR(0) = layerBoring.Layers(j).OCR
                                .PassiveSpringsA(i).Ko(stage) = layerBoring.Layers(j).Ko

                                ' B copies A's scaled values, so both passive sets match.
                                .PassiveSpringsB(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex  'Set default index

                                .PassiveSpringsB(i).f(stage) = .PassiveSpringsA(i).f(stage) 'Load first boring total specific weight
                                .PassiveSpringsB(i).g(stage) = .PassiveSpringsA(i).g(stage) 'Load first boring dry specific weight
                                .PassiveSpringsB(i).e50(stage) = .PassiveSpringsA(i).e50(stage)
                                .PassiveSpringsB(i).k(stage) = .PassiveSpringsA(i).k(stage)

                                ' OCR again goes to element 0 of each set.
                                .PassiveSpringsB(i).OCR(0) = layerBoring.Layers(j).OCR
                                .PassiveSpringsB(i).Ko(stage) = .PassiveSpringsA(i).Ko(stage)


                                .PassiveSpringsA(i).Kx(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).ShearStiffnessZ
                                .PassiveSpringsB(i).Kx(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).ShearStiffnessZ

                                .PassiveSpringsA(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex 'Set default index

                                ' Both Poisson entries take the single layer's value.
                                .PressureAu(i) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).PoissonRatio
                                .PressureAv(i) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).PoissonRatio

                                .PassiveSpringsA(i).i = soilLayers(layerBoring.Layers(j).SoilTypeIndex).InterfaceFriction
                                .PassiveSpringsB(i).i = soilLayers(layerBoring.Layers(j).SoilTypeIndex).InterfaceFriction
                            Next
                        Catch ex As Exception
                            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(904)))
                        End Try
                    ' Several layers: the B pass runs first, then the A pass, each with its own
                    ' top-down layer counter.
                    Case Is > 1
                        j = 1
                        For i = 0 To solver.NodeCount()
                            If (j + 1) <= Nstrati Then
                                If solver.RES.EL(i) < layerBoring.Layers(j).EL And solver.RES.EL(i) > layerBoring.Layers(j + 1).EL Then

                                    j = j
                                End If
                                ' Non-strict test, as on the left: a node exactly on a layer top
                                ' is assigned to the lower layer for B.
                                Do While j + 1 <= Nstrati AndAlso solver.RES.EL(i) <= layerBoring.Layers(j + 1).EL : j = j + 1 : Loop
                            End If
                            j = Math.Min(j, Nstrati)

                            ' B's nqq is written only for SoilType 1.
                            If soilLayers(layerBoring.Layers(j).SoilTypeIndex).SoilType = 1 Then .PassiveSpringsB(i).nqq(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).IsUndrained
                            .PassiveSpringsB(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex  'Set default index
                            ' d stores the chosen layer number for the node.
                            .PassiveSpringsB(i).d(stage) = j
                            .PassiveSpringsB(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex  'Set default index

                            .PassiveSpringsB(i).f(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightTotal / ForceFactor 'Load first boring total specific weight
                            .PassiveSpringsB(i).g(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightDry / ForceFactor 'Load first boring dry specific weight
                            .PassiveSpringsB(i).e50(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                            .PassiveSpringsB(i).k(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).kReese / ForceFactor * LengthFactor ''kReese in N/cm3 ->t/m2 =N_41_125*t/cm3/(t/cm2)

                            .PassiveSpringsB(i).OCR(0) = layerBoring.Layers(j).OCR
                            .PassiveSpringsB(i).Ko(stage) = layerBoring.Layers(j).Ko

                            .PassiveSpringsB(i).i = soilLayers(layerBoring.Layers(j).SoilTypeIndex).InterfaceFriction

                            .PassiveSpringsB(i).Kx(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).ShearStiffnessZ
                            ' The B pass sets PressureAv; the A pass below sets PressureAu.
                            .PressureAv(i) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).PoissonRatio

                        Next
                        ' Counter reset, so the A pass starts again from the first layer.
                        j = 1
                        'CASE 1
                        For i = 0 To solver.NodeCount()
                            If (j + 1) <= Nstrati Then
                                If solver.RES.EL(i) < layerBoring.Layers(j).EL And (solver.RES.EL(i) >= layerBoring.Layers(j + 1).EL) = True Then

                                    j = j
                                End If
                                ' Strict test: boundary nodes stay in the upper layer for A, as in
                                ' the left routine.
                                Do While j + 1 <= Nstrati AndAlso solver.RES.EL(i) < layerBoring.Layers(j + 1).EL : j = j + 1 : Loop
                            End If
                            j = Math.Min(j, Nstrati)

                            .PassiveSpringsA(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex 'Set default index
                            .PassiveSpringsA(i).d(stage) = j

                            ' A's nqq is False for any soil type other than 1.
                            If Not soilLayers(layerBoring.Layers(j).SoilTypeIndex).SoilType = 1 Then
                                .PassiveSpringsA(i).nqq(stage) = False
                            Else
                                .PassiveSpringsA(i).nqq(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).IsUndrained
                            End If

                            .PassiveSpringsA(i).SoilIndex(stage) = layerBoring.Layers(j).SoilTypeIndex 'Set default index

                            .PassiveSpringsA(i).f(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightTotal / ForceFactor 'Load first boring total specific weight
                            .PassiveSpringsA(i).g(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).UnitWeightDry / ForceFactor 'Load first boring dry specific weight
                            .PassiveSpringsA(i).e50(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                            .PassiveSpringsA(i).k(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).kReese / ForceFactor * LengthFactor ''kReese in N/cm3 ->t/m2 =N_41_125*t/cm3/(t/cm2)

                            .PassiveSpringsA(i).OCR(0) = layerBoring.Layers(j).OCR
                            .PassiveSpringsA(i).Ko(stage) = layerBoring.Layers(j).Ko

                            .PassiveSpringsA(i).i = soilLayers(layerBoring.Layers(j).SoilTypeIndex).InterfaceFriction

                            .PassiveSpringsA(i).Kx(stage) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).ShearStiffnessZ

                            .PressureAu(i) = soilLayers(layerBoring.Layers(j).SoilTypeIndex).PoissonRatio
                        Next

                End Select

            End With
        End Sub

        ''' <summary>
        ''' Dispatches strength setup for one stage: the base variant when useCustomLines is False,
        ''' otherwise the custom-line variant, which also receives project. All other arguments pass
        ''' straight through.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsOneStage(ByRef stageIndex As Integer, ByRef layerBoring As BoringHelpers.Boring, ByRef solver As WallSolver, ByRef stageData As StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef mode As Integer, ByRef useCustomLines As Boolean, ByRef wall As RetainingWall, ByRef baseSoilLayers As List(Of EarthPressure.SoilLayer2), ByRef project As ProjectModel)
            If Not useCustomLines Then
                SetUp_SoilSpringStrengthsOneStage_BASE(stageIndex, layerBoring, solver, stageData, options, soilLayers, codeSet, section, mode, wall, baseSoilLayers)
                Return
            End If
            SetUp_SoilSpringStrengthsOneStage_CustomLine(stageIndex, layerBoring, solver, stageData, options, soilLayers, codeSet, section, mode, wall, baseSoilLayers, project)
        End Sub

    End Class

End Module
