Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Fills per-node, per-boundary soil strength and stiffness values into the four spring
        ''' sets of results, then sets their activation and water flags. Each of four node passes
        ''' does the same steps. It finds the wall limits at the node elevation and offsets the x
        ''' position. It builds an equivalent boring there, looks up the layer, and derives factored
        ''' friction and cohesion for every boundary entry. ActiveSpringsB and ActiveSpringsA build
        ''' their boring at leftX; PassiveSpringsB and PassiveSpringsA build theirs at rightX. A
        ''' last pass over boundaries compares node elevations with stage surfaces and water levels,
        ''' then calls the anchor routine.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCustomLayerLines_GravityWall(ByVal crossSection As BoringHelpers.Boring, ByRef results As WallAnalysis.WallSolver, _
                                           ByRef boundaries As List(Of StageListHelpers.StageSettings), ByRef currentStage As FlowBoundaryHelpers.FlowSettings, _
                                           ByRef soilParams As List(Of EarthPressure.SoilLayer2), ByRef globalFS As SoilCodeDefaults.SoilCodeSet, _
                                           ByRef analysisOptions As SummaryTableBuilder.DesignSection, ByRef useJ As Boolean, ByRef currentWallIndex As Integer, _
                                           ByRef wallData As WallStressCalculator.WallData, ByRef initialStageResults As WallAnalysis.RetainingWall, _
                                           ByRef currentSoils As List(Of EarthPressure.SoilLayer2), ByRef projectModel As CountryLookup.ProjectModel)
            'we are solving springs at nodes
            Dim nodeIndex As Integer
            Dim layerIndex As Integer
            Dim boringLayer As Integer
            Dim leftX As Double
            Dim rightX As Double
            Dim friction As Double
            Dim cohesion As Double

            Dim soilIndex As Integer
            Dim soilCount As Integer
            Dim lastBoundary As Integer

            Dim factorC As Double
            Dim factorFr As Double
            Dim factorSu As Double
            Dim conversionFactor As Double
            Dim kFactor As Double

            Dim lastLeftPoint As Integer
            Dim rightPoint As Integer
            Dim leftGround As Double
            Dim rightGround As Double

            soilIndex = 0
            soilCount = soilParams.Count - 1
            ' lastBoundary is the last index of boundaries. Every spring property array below is
            ' indexed by boundary entry through layerIndex, so those arrays need at least
            ' boundaries.Count slots.
            lastBoundary = boundaries.Count - 1

            Dim baseBoring As New BoringHelpers.Boring(True, True)

            ' baseBoring starts as a copy of crossSection. It is the fallback when a layer lookup
            ' gives a negative index. Before the passive passes it is regenerated at the first
            ' right-surface point, so passive fallbacks read that boring instead.
            crossSection.CopyTo(baseBoring, True, True)
            '<soilcode>
            factorC = BinaryResources.GetDouble(9)
            factorSu = BinaryResources.GetDouble(9)
            factorFr = BinaryResources.GetDouble(9)
            '</soilcode>

            conversionFactor = BinaryResources.GetDouble(9) / analysisOptions.ProjectInfo.w
            kFactor = Math.Pow(analysisOptions.ProjectInfo.z, BinaryResources.GetDouble(11))

            soilIndex = 0
            Dim boring As New BoringHelpers.Boring(True, True)

            ' for each stage set up the springs

            For nodeIndex = 0 To results.NodeCount
                'find the corners of the slope at that elevation
                WallStressCalculator.Find_RT_Xlimits_AtEL(wallData, results.RES.EL(nodeIndex), leftX, rightX)
                ' The load-side x is the left limit at this elevation shifted by GetDouble(451).
                ' The passive passes shift the right limit by GetDouble(241) instead.
                leftX += BinaryResources.GetDouble(451)

                ' GenerateEquivalentBoringAtX overwrites the one shared boring object on each
                ' call. Every lookup for a node must therefore read it before the next node
                ' rebuilds it.
                analysisOptions.SurfaceLines(0).GenerateEquivalentBoringAtX(0, leftX, analysisOptions, boring, soilParams, projectModel)
                ' First do springs on the load side
                soilIndex = UnitConversions.LayerAt_XYZ(CInt(leftX), leftX, results.RES.EL(nodeIndex), boundaries(0), boring, initialStageResults, analysisOptions, True, soilParams, projectModel)
                ' The LayerAt_XYZ result is used as a layer index into boring. A negative result
                ' means no layer was found, and the boundary loop handles that case.
                boringLayer = soilIndex
                '<soilcode>

                For layerIndex = 0 To lastBoundary
                    ' Only a negative index falls back to the first layer of baseBoring. Setting
                    ' boringLayer to 0 keeps the later Ko lookup in range and sends the remaining
                    ' boundaries to boring.Layers(0).
                    If boringLayer < 0 Then
                        soilIndex = baseBoring.Layers(0).SoilTypeIndex
                        boringLayer = 0
                    Else
                        soilIndex = boring.Layers(boringLayer).SoilTypeIndex
                    End If
                    ' For cohesive soils (SoilType 0), nqq copies IsUndrained. For other types
                    ' this pass leaves nqq as it was, whereas the ActiveSpringsA and
                    ' PassiveSpringsA passes set it True.
                    If soilParams(soilIndex).SoilType = 0 Then results.ActiveSpringsB(nodeIndex).nqq(layerIndex) = soilParams(soilIndex).IsUndrained
                    results.ActiveSpringsB(nodeIndex).SoilIndex(layerIndex) = soilIndex
                    results.ActiveSpringsB(nodeIndex).d(layerIndex) = boringLayer
                    ' The factors are reset for each boundary, so a soil code chosen for one stage
                    ' does not carry into the next. The final Else branch relies on this reset
                    ' because it assigns no factor.
                    factorC = BinaryResources.GetDouble(9)
                    factorSu = BinaryResources.GetDouble(9)
                    factorFr = BinaryResources.GetDouble(9)

                    cohesion = soilParams(soilIndex).Cohesion / conversionFactor

                    ' Factors come from one of three tiers. The first is a stage-specific case
                    ' from SoilCodeDefaults.Columns, used when the boundary has SoilCode_Use and
                    ' UseMultipleCodes and the soil has UseInVariation. The second is globalFS
                    ' case 0, used when only the last two conditions hold. Otherwise friction is
                    ' unfactored. The factored tiers reduce friction through its tangent, atan(tan
                    ' φ / F_Fr): a tangent of 0.70 with F_Fr 1.25 becomes atan(0.56). These tiers
                    ' read currentSoils, while the unfactored tier reads soilParams. And evaluates
                    ' every operand.
                    If boundaries(layerIndex).SoilCode_Use And soilParams(soilIndex).UseInVariation And boundaries(layerIndex).UseMultipleCodes = True Then
                        factorSu = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_Su
                        factorC = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_C
                        factorFr = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_Fr
                        friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorFr)
                    ElseIf soilParams(soilIndex).UseInVariation And boundaries(layerIndex).UseMultipleCodes Then
                        factorSu = globalFS.Cases(0).F_Su
                        factorC = globalFS.Cases(0).F_C
                        factorFr = globalFS.Cases(0).F_Fr
                        friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorFr)
                    Else
                        friction = soilParams(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                        cohesion = soilParams(soilIndex).Cohesion / conversionFactor
                    End If

                    ' UndrainedAnalysis sets the strength of cohesive soil. Case 0 divides
                    ' cohesion by F_C. Case 1 sets friction to the resource value and cohesion to
                    ' UndrainedShearStrength / (F_Su × conversionFactor): Su 40 with F_Su 1.5
                    ' gives 26.67 before the conversion division. Case 2 does the same as case 1,
                    ' but only for IsUndrained soils; other soils keep the cohesion from above
                    ' without the F_C division. Case 3 reduces the FRu friction by F_Su. Other
                    ' values change nothing.
                    If soilParams(soilIndex).SoilType = 0 Then

                        results.ActiveSpringsB(nodeIndex).SoilType(layerIndex) = 0

                        Select Case boundaries(layerIndex).UndrainedAnalysis
                            Case 0
                                cohesion /= factorC
                            Case 1
                                friction = BinaryResources.GetDouble(8)
                                cohesion = soilParams(soilIndex).UndrainedShearStrength / (factorSu * conversionFactor)
                            Case 2
                                If soilParams(soilIndex).IsUndrained Then
                                    cohesion = soilParams(soilIndex).UndrainedShearStrength / (factorSu * conversionFactor)
                                    friction = BinaryResources.GetDouble(8)
                                End If
                            Case 3
                                friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorSu)
                                cohesion = soilParams(soilIndex).UndrainedShearStrength / (factorSu * conversionFactor)
                        End Select
                    Else
                        ' Non-cohesive soils always divide cohesion by F_C, whatever
                        ' UndrainedAnalysis says.
                        cohesion /= factorC

                    End If
                    ' The derived values are stored per boundary: e is friction and c is cohesion.
                    ' f and g are the total and dry unit weights. e50 is divided by GetDouble(88).
                    ' k is kReese scaled by kFactor. Ko comes from the boring layer rather than
                    ' the soil table, and Kx from ShearStiffnessZ.
                    results.ActiveSpringsB(nodeIndex).e(layerIndex) = friction
                    results.ActiveSpringsB(nodeIndex).c(layerIndex) = cohesion
                    results.ActiveSpringsB(nodeIndex).SoilIndex(layerIndex) = soilIndex
                    results.ActiveSpringsB(nodeIndex).f(layerIndex) = soilParams(soilIndex).UnitWeightTotal / conversionFactor
                    results.ActiveSpringsB(nodeIndex).g(layerIndex) = soilParams(soilIndex).UnitWeightDry / conversionFactor
                    results.ActiveSpringsB(nodeIndex).e50(layerIndex) = soilParams(soilIndex).e50 / BinaryResources.GetDouble(88)
                    results.ActiveSpringsB(nodeIndex).k(layerIndex) = soilParams(soilIndex).kReese / conversionFactor * kFactor
                    ' boring.Layers(boringLayer) needs a non-negative index. That is why negative
                    ' lookups were reset to 0 above.
                    results.ActiveSpringsB(nodeIndex).Ko(layerIndex) = boring.Layers(boringLayer).Ko
                    results.ActiveSpringsB(nodeIndex).Kx(layerIndex) = soilParams(soilIndex).ShearStiffnessZ

                Next layerIndex
                '</soilcode>

                layerIndex = boring.LayerIndexAtEL(results.RES.EL(nodeIndex))
                ' layerIndex is reused here for the boring layer at the node elevation, clamped to
                ' 0 when none is found. OCR is stored only at index 0, not per boundary.
                If layerIndex < 0 Then layerIndex = 0
                results.ActiveSpringsB(nodeIndex).OCR(0) = boring.Layers(layerIndex).OCR
                ' InterfaceFriction and PoissonRatio come from soilIndex as left by the last
                ' boundary iteration. They therefore describe the soil chosen for the final stage
                ' entry.
                results.ActiveSpringsB(nodeIndex).i = soilParams(soilIndex).InterfaceFriction
                ' The PassiveSpringsB pass later writes PressureAv again for every node, replacing
                ' this value.
                results.PressureAv(nodeIndex) = soilParams(soilIndex).PoissonRatio
            Next nodeIndex
            '
            ''SET UP TYPE IKV SPRINGS OR THE GROUND SURFACE ON THE LOAD SIDE OF THE WALL
            soilIndex = 0

            ' The ActiveSpringsA pass uses the same x and boring as the ActiveSpringsB pass. It
            ' passes currentSoils to LayerAt_XYZ and always sets nqq, True for non-cohesive soils.
            For nodeIndex = 0 To results.NodeCount
                'find the corners of the slope at that elevation
                WallStressCalculator.Find_RT_Xlimits_AtEL(wallData, results.RES.EL(nodeIndex), leftX, rightX)
                leftX += BinaryResources.GetDouble(451)

                analysisOptions.SurfaceLines(0).GenerateEquivalentBoringAtX(0, leftX, analysisOptions, boring, soilParams, projectModel)
                soilIndex = UnitConversions.LayerAt_XYZ(CInt(leftX), leftX, results.RES.EL(nodeIndex), boundaries(0), boring, initialStageResults, analysisOptions, True, currentSoils, projectModel)
                boringLayer = soilIndex
                ' boringLayer is clamped before the boundary loop, so the baseBoring fallback
                ' inside that loop is not taken in this pass.
                If boringLayer < 0 Then boringLayer = 0
                For layerIndex = 0 To lastBoundary
                    If boringLayer < 0 Then
                        soilIndex = baseBoring.Layers(0).SoilTypeIndex
                    Else
                        soilIndex = boring.Layers(boringLayer).SoilTypeIndex
                    End If

                    results.ActiveSpringsA(nodeIndex).SoilIndex(layerIndex) = soilIndex

                    results.ActiveSpringsA(nodeIndex).d(layerIndex) = boringLayer

                    'this sorts out the type of springs used UV or IKV as this is the only difference
                    If soilParams(soilIndex).SoilType <> 0 Then
                        results.ActiveSpringsA(nodeIndex).nqq(layerIndex) = True
                    Else
                        results.ActiveSpringsA(nodeIndex).nqq(layerIndex) = soilParams(soilIndex).IsUndrained
                    End If

                    factorC = BinaryResources.GetDouble(9)
                    factorSu = BinaryResources.GetDouble(9)
                    factorFr = BinaryResources.GetDouble(9)

                    cohesion = soilParams(soilIndex).Cohesion / conversionFactor

                    If boundaries(layerIndex).SoilCode_Use And soilParams(soilIndex).UseInVariation And boundaries(layerIndex).UseMultipleCodes = True Then
                        factorSu = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_Su
                        factorC = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_C
                        factorFr = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_Fr
                        friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorFr)
                    ElseIf soilParams(soilIndex).UseInVariation And boundaries(layerIndex).UseMultipleCodes Then
                        factorSu = globalFS.Cases(0).F_Su
                        factorC = globalFS.Cases(0).F_C
                        factorFr = globalFS.Cases(0).F_Fr
                        friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorFr)
                    Else
                        friction = soilParams(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                        cohesion = soilParams(soilIndex).Cohesion / conversionFactor
                    End If

                    If soilParams(soilIndex).SoilType = 0 Then
                        'not drained conditions
                        results.ActiveSpringsA(nodeIndex).SoilType(layerIndex) = 0

                        Select Case boundaries(layerIndex).UndrainedAnalysis
                            Case 0
                                cohesion /= factorC
                            Case 1
                                friction = BinaryResources.GetDouble(8)
                                cohesion = soilParams(soilIndex).UndrainedShearStrength / (conversionFactor * factorSu)
                            Case 2
                                If soilParams(soilIndex).IsUndrained Then
                                    cohesion = soilParams(soilIndex).UndrainedShearStrength / (conversionFactor * factorSu)
                                    friction = BinaryResources.GetDouble(8)
                                End If
                            Case 3
                                friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorSu)
                                cohesion = soilParams(soilIndex).UndrainedShearStrength / (factorSu * conversionFactor)
                        End Select
                    Else
                        cohesion /= factorC

                    End If
                    ' The stored fields follow the same formulas as the ActiveSpringsB pass. Only
                    ' the target spring set and the nqq rule differ.
                    results.ActiveSpringsA(nodeIndex).e(layerIndex) = friction
                    results.ActiveSpringsA(nodeIndex).c(layerIndex) = cohesion
                    results.ActiveSpringsA(nodeIndex).SoilIndex(layerIndex) = soilIndex
                    results.ActiveSpringsA(nodeIndex).f(layerIndex) = soilParams(soilIndex).UnitWeightTotal / conversionFactor

                    results.ActiveSpringsA(nodeIndex).g(layerIndex) = soilParams(soilIndex).UnitWeightDry / conversionFactor
                    results.ActiveSpringsA(nodeIndex).e50(layerIndex) = soilParams(soilIndex).e50 / BinaryResources.GetDouble(88)
                    results.ActiveSpringsA(nodeIndex).k(layerIndex) = soilParams(soilIndex).kReese / conversionFactor * kFactor
                    results.ActiveSpringsA(nodeIndex).Ko(layerIndex) = boring.Layers(boringLayer).Ko
                    results.ActiveSpringsA(nodeIndex).Kx(layerIndex) = soilParams(soilIndex).ShearStiffnessZ
                Next layerIndex

                'end the layer loop
                'put the OCR on layer zero as that is all that's needed
                analysisOptions.SurfaceLines(0).GenerateEquivalentBoringAtX(0, leftX, analysisOptions, boring, soilParams, projectModel)
                ' The boring was rebuilt at the same leftX just before this, so the OCR lookup
                ' reads this node's profile.
                layerIndex = boring.LayerIndexAtEL(results.RES.EL(nodeIndex))
                If layerIndex < 0 Then
                    layerIndex = 0
                End If


                results.ActiveSpringsA(nodeIndex).OCR(0) = boring.Layers(layerIndex).OCR
                results.ActiveSpringsA(nodeIndex).i = soilParams(soilIndex).InterfaceFriction

            Next nodeIndex
            'Set up the spring depth

            analysisOptions.SurfaceLines(0).GenerateEquivalentBoringAtX(0, boundaries(0).RightSurface(0).X, analysisOptions, baseBoring, soilParams, projectModel)
            Dim layerCount As Integer
            layerCount = baseBoring.Nlayers
            ''
            'SET UP BIKV SPRINGS ON THE LOAD SIDE OF THE CENTER OF THE WALL
            soilIndex = 0

            ' In the PassiveSpringsB pass, the limits are read into rightX and shifted by
            ' GetDouble(241), and the boring is built there. The baseBoring fallback now refers to
            ' the boring regenerated at the first right-surface point.
            For nodeIndex = 0 To results.NodeCount
                'find the corners of the slope at that elevation
                WallStressCalculator.Find_RT_Xlimits_AtEL(wallData, results.RES.EL(nodeIndex), rightX, rightX)
                rightX = rightX + BinaryResources.GetDouble(241)
                analysisOptions.SurfaceLines(0).GenerateEquivalentBoringAtX(0, rightX, analysisOptions, boring, soilParams, projectModel)
                soilIndex = UnitConversions.LayerAt_XYZ(CInt(leftX), leftX, results.RES.EL(nodeIndex), boundaries(0), boring, initialStageResults, analysisOptions, True, currentSoils, projectModel)
                boringLayer = soilIndex
                If boringLayer < 0 Then boringLayer = 0
                For layerIndex = 0 To lastBoundary
                    ' Here the fallback tests soilIndex, not boringLayer. On the first boundary
                    ' soilIndex still holds the lookup result; after that it holds a soil type
                    ' index. A second check replaces a negative SoilTypeIndex read from the boring
                    ' with baseBoring's first layer.
                    If soilIndex < 0 Then
                        soilIndex = baseBoring.Layers(0).SoilTypeIndex
                    Else
                        soilIndex = boring.Layers(boringLayer).SoilTypeIndex
                    End If
                    If soilIndex < 0 Then
                        soilIndex = baseBoring.Layers(0).SoilTypeIndex
                    End If
                    'this sorts out the type of springs used UV or IKV as this is the only difference
                    If soilParams(soilIndex).SoilType = 0 Then
                        results.PassiveSpringsB(nodeIndex).nqq(layerIndex) = soilParams(soilIndex).IsUndrained
                    End If

                    results.PassiveSpringsB(nodeIndex).SoilIndex(layerIndex) = soilIndex
                    results.PassiveSpringsB(nodeIndex).d(layerIndex) = boringLayer

                    factorC = BinaryResources.GetDouble(9)
                    factorSu = BinaryResources.GetDouble(9)
                    factorFr = BinaryResources.GetDouble(9)

                    cohesion = soilParams(soilIndex).Cohesion / conversionFactor

                    If boundaries(layerIndex).SoilCode_Use And soilParams(soilIndex).UseInVariation And boundaries(layerIndex).UseMultipleCodes = True Then
                        factorSu = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_Su
                        factorC = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_C
                        factorFr = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_Fr
                        friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorFr)
                    ElseIf soilParams(soilIndex).UseInVariation And boundaries(layerIndex).UseMultipleCodes Then
                        factorSu = globalFS.Cases(0).F_Su
                        factorC = globalFS.Cases(0).F_C
                        factorFr = globalFS.Cases(0).F_Fr
                        friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorFr)
                    Else
                        friction = soilParams(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                        cohesion = soilParams(soilIndex).Cohesion / conversionFactor
                    End If
                    If soilParams(soilIndex).SoilType = 0 Then
                        'not drained conditions
                        results.PassiveSpringsB(nodeIndex).SoilType(layerIndex) = 0
                        ' The UndrainedAnalysis cases follow the same rules as the active passes.
                        Select Case boundaries(layerIndex).UndrainedAnalysis
                            Case 0
                                cohesion /= factorC
                            Case 1
                                friction = BinaryResources.GetDouble(8)
                                cohesion = soilParams(soilIndex).UndrainedShearStrength / (factorSu * conversionFactor)
                            Case 2

                                If soilParams(soilIndex).IsUndrained Then
                                    cohesion = soilParams(soilIndex).UndrainedShearStrength / (factorSu * conversionFactor)
                                    friction = BinaryResources.GetDouble(8)
                                End If
                            Case 3
                                friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorSu)
                                cohesion = soilParams(soilIndex).UndrainedShearStrength / (factorSu * conversionFactor)
                        End Select
                    Else
                        cohesion /= factorC
                    End If
                    results.PassiveSpringsB(nodeIndex).e(layerIndex) = friction
                    results.PassiveSpringsB(nodeIndex).c(layerIndex) = cohesion
                    results.PassiveSpringsB(nodeIndex).SoilIndex(layerIndex) = soilIndex
                    results.PassiveSpringsB(nodeIndex).f(layerIndex) = soilParams(soilIndex).UnitWeightTotal / conversionFactor

                    results.PassiveSpringsB(nodeIndex).g(layerIndex) = soilParams(soilIndex).UnitWeightDry / conversionFactor
                    results.PassiveSpringsB(nodeIndex).e50(layerIndex) = soilParams(soilIndex).e50 / BinaryResources.GetDouble(88)
                    results.PassiveSpringsB(nodeIndex).k(layerIndex) = soilParams(soilIndex).kReese / conversionFactor * kFactor
                    results.PassiveSpringsB(nodeIndex).Ko(layerIndex) = boring.Layers(boringLayer).Ko
                    results.PassiveSpringsB(nodeIndex).Kx(layerIndex) = soilParams(soilIndex).ShearStiffnessZ

                Next layerIndex
                'end the layer loop


                'put the OCR on layer zero as that is all that's needed

                analysisOptions.SurfaceLines(0).GenerateEquivalentBoringAtX(0, rightX, analysisOptions, boring, soilParams, projectModel)
                layerIndex = boring.LayerIndexAtEL(results.RES.EL(nodeIndex))

                If layerIndex < 0 Then
                    layerIndex = 0
                End If

                results.PassiveSpringsB(nodeIndex).OCR(0) = boring.Layers(layerIndex).OCR
                results.PassiveSpringsB(nodeIndex).i = soilParams(soilIndex).InterfaceFriction
                ' This write replaces the PressureAv value from the ActiveSpringsB pass. After the
                ' method, PressureAv holds the Poisson ratio found in this pass.
                results.PressureAv(nodeIndex) = soilParams(soilIndex).PoissonRatio

            Next nodeIndex

            '
            ''SET UP TYPE IKV SPRINGS OR THE GROUND SURFACE ON THE LOAD SIDE OF THE WALL
            soilIndex = 0

            ' The PassiveSpringsA pass mirrors ActiveSpringsA, setting nqq True for non-cohesive
            ' soils, but builds its boring at the shifted rightX.
            For nodeIndex = 0 To results.NodeCount
                'find the corners of the slope at that elevation
                WallStressCalculator.Find_RT_Xlimits_AtEL(wallData, results.RES.EL(nodeIndex), rightX, rightX)
                rightX = rightX + BinaryResources.GetDouble(241)
                analysisOptions.SurfaceLines(0).GenerateEquivalentBoringAtX(0, rightX, analysisOptions, boring, soilParams, projectModel)
                soilIndex = UnitConversions.LayerAt_XYZ(CInt(leftX), leftX, results.RES.EL(nodeIndex), boundaries(0), boring, initialStageResults, analysisOptions, True, currentSoils, projectModel)
                boringLayer = soilIndex
                If boringLayer < 0 Then boringLayer = 0
                For layerIndex = 0 To lastBoundary
                    ' Only the first boundary can see a negative soilIndex here. Later boundaries
                    ' always read boring.Layers(boringLayer).
                    If soilIndex < 0 Then
                        soilIndex = baseBoring.Layers(0).SoilTypeIndex
                    Else
                        soilIndex = boring.Layers(boringLayer).SoilTypeIndex
                    End If
                    results.PassiveSpringsA(nodeIndex).SoilIndex(layerIndex) = soilIndex
                    results.PassiveSpringsA(nodeIndex).d(layerIndex) = boringLayer
                    'this sorts out the type of springs used UV or IKV as this is the only difference
                    If soilParams(soilIndex).SoilType <> 0 Then
                        results.PassiveSpringsA(nodeIndex).nqq(layerIndex) = True
                    Else
                        results.PassiveSpringsA(nodeIndex).nqq(layerIndex) = soilParams(soilIndex).IsUndrained
                    End If

                    factorC = BinaryResources.GetDouble(9)
                    factorSu = BinaryResources.GetDouble(9)
                    factorFr = BinaryResources.GetDouble(9)

                    cohesion = soilParams(soilIndex).Cohesion / conversionFactor

                    If boundaries(layerIndex).SoilCode_Use And soilParams(soilIndex).UseInVariation And boundaries(layerIndex).UseMultipleCodes = True Then
                        factorSu = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_Su
                        factorC = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_C
                        factorFr = SoilCodeDefaults.Columns(boundaries(layerIndex).SoilCode_Index).Cases(boundaries(layerIndex).SoilCode_Case).F_Fr
                        friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorFr)
                    ElseIf soilParams(soilIndex).UseInVariation And boundaries(layerIndex).UseMultipleCodes Then
                        factorSu = globalFS.Cases(0).F_Su
                        factorC = globalFS.Cases(0).F_C
                        factorFr = globalFS.Cases(0).F_Fr
                        friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorFr)
                    Else
                        friction = soilParams(soilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                        cohesion = soilParams(soilIndex).Cohesion / conversionFactor
                    End If
                    If soilParams(soilIndex).SoilType = 0 Then
                        'not drained conditions
                        results.PassiveSpringsA(nodeIndex).SoilType(layerIndex) = 0
                        Select Case boundaries(layerIndex).UndrainedAnalysis
                            Case 0
                                cohesion /= factorC
                            Case 1
                                friction = BinaryResources.GetDouble(8)
                                cohesion = soilParams(soilIndex).UndrainedShearStrength / (conversionFactor * factorSu)
                            Case 2
                                If soilParams(soilIndex).IsUndrained Then
                                    cohesion = soilParams(soilIndex).UndrainedShearStrength / (conversionFactor * factorSu)
                                    friction = BinaryResources.GetDouble(8)
                                End If
                            Case 3
                                friction = Math.Atan(Math.Tan(currentSoils(soilIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / factorSu)
                                cohesion = soilParams(soilIndex).UndrainedShearStrength / (factorSu * conversionFactor)
                        End Select
                    Else
                        cohesion /= factorC
                    End If
                    results.PassiveSpringsA(nodeIndex).e(layerIndex) = friction
                    results.PassiveSpringsA(nodeIndex).c(layerIndex) = cohesion
                    results.PassiveSpringsA(nodeIndex).SoilIndex(layerIndex) = soilIndex
                    results.PassiveSpringsA(nodeIndex).f(layerIndex) = soilParams(soilIndex).UnitWeightTotal / conversionFactor
                    results.PassiveSpringsA(nodeIndex).g(layerIndex) = soilParams(soilIndex).UnitWeightDry / conversionFactor
                    results.PassiveSpringsA(nodeIndex).e50(layerIndex) = soilParams(soilIndex).e50 / BinaryResources.GetDouble(88)
                    results.PassiveSpringsA(nodeIndex).k(layerIndex) = soilParams(soilIndex).kReese / conversionFactor * kFactor
                    results.PassiveSpringsA(nodeIndex).Ko(layerIndex) = boring.Layers(boringLayer).Ko
                    results.PassiveSpringsA(nodeIndex).Kx(layerIndex) = soilParams(soilIndex).ShearStiffnessZ

                Next layerIndex
                'end the layer loop
                'put the OCR on layer zero as that is all that's needed
                layerIndex = boring.LayerIndexAtEL(results.RES.EL(nodeIndex))

                ' No boring is rebuilt before this lookup. The boring is still the one built at
                ' rightX for this node, so the same profile is read.
                If layerIndex < 0 Then layerIndex = 0

                results.PassiveSpringsA(nodeIndex).OCR(0) = boring.Layers(layerIndex).OCR

                results.PassiveSpringsA(nodeIndex).i = soilParams(soilIndex).InterfaceFriction
                ' PressureAu receives the Poisson ratio from this pass, separate from PressureAv.
                results.PressureAu(nodeIndex) = soilParams(soilIndex).PoissonRatio

            Next nodeIndex

            ' lastLeftPoint is the last point of the left surface and rightPoint the first point
            ' of the right surface. Their Y values gate the active and passive springs. leftGround
            ' and rightGround take WaterData.Z and PrimaryValue. With UseWaterLine, they instead
            ' take the custom water surface evaluated at the wall x (RES.x) and at the first
            ' right-surface X.
            For layerIndex = 0 To lastBoundary
                lastLeftPoint = boundaries(layerIndex).LeftSurface.GetUpperBound(0)
                rightPoint = 0
                leftGround = boundaries(layerIndex).WaterData.Z
                rightGround = boundaries(layerIndex).WaterData.PrimaryValue
                If boundaries(layerIndex).WaterData.UseWaterLine Then
                    leftGround = boundaries(layerIndex).WaterData.CustomSurface.Y_Surface(results.RES.x)
                    rightGround = boundaries(layerIndex).WaterData.CustomSurface.Y_Surface(boundaries(layerIndex).RightSurface(0).X)
                End If

                For nodeIndex = 0 To results.NodeCount
                    ' IsActive is rewritten only when useJ is True; otherwise the existing flags
                    ' stay. Nodes below the surface Y get both springs off, nodes above get both
                    ' on, and a node exactly at it gets A on and B off. Example with surface Y 5:
                    ' EL 6 has both active, EL 5 has A only, EL 4 has neither.
                    If useJ = True Then

                        If results.RES.EL(nodeIndex) < boundaries(layerIndex).LeftSurface(lastLeftPoint).Y Then
                            results.ActiveSpringsA(nodeIndex).IsActive(layerIndex) = False
                            results.ActiveSpringsB(nodeIndex).IsActive(layerIndex) = False
                        End If

                        If results.RES.EL(nodeIndex) > boundaries(layerIndex).LeftSurface(lastLeftPoint).Y Then
                            results.ActiveSpringsA(nodeIndex).IsActive(layerIndex) = True
                            results.ActiveSpringsB(nodeIndex).IsActive(layerIndex) = True
                        End If

                        If results.RES.EL(nodeIndex) = boundaries(layerIndex).LeftSurface(lastLeftPoint).Y Then
                            results.ActiveSpringsA(nodeIndex).IsActive(layerIndex) = True
                            results.ActiveSpringsB(nodeIndex).IsActive(layerIndex) = False
                        End If

                        If results.RES.EL(nodeIndex) < boundaries(layerIndex).RightSurface(rightPoint).Y Then
                            results.PassiveSpringsA(nodeIndex).IsActive(layerIndex) = False
                            results.PassiveSpringsB(nodeIndex).IsActive(layerIndex) = False
                        End If

                        If results.RES.EL(nodeIndex) > boundaries(layerIndex).RightSurface(rightPoint).Y Then
                            results.PassiveSpringsA(nodeIndex).IsActive(layerIndex) = True
                            results.PassiveSpringsB(nodeIndex).IsActive(layerIndex) = True
                        End If

                        If results.RES.EL(nodeIndex) = boundaries(layerIndex).RightSurface(rightPoint).Y Then
                            results.PassiveSpringsA(nodeIndex).IsActive(layerIndex) = True
                            results.PassiveSpringsB(nodeIndex).IsActive(layerIndex) = False

                        End If
                    End If
                    ' v is first set True for every node on this boundary. It is cleared only for
                    ' nodes strictly below that side's water level, so a node exactly at the level
                    ' keeps True. Unlike IsActive, this runs regardless of useJ.
                    results.ActiveSpringsA(nodeIndex).v(layerIndex) = True
                    results.ActiveSpringsB(nodeIndex).v(layerIndex) = True

                    If results.RES.EL(nodeIndex) < leftGround Then
                        results.ActiveSpringsA(nodeIndex).v(layerIndex) = False
                        results.ActiveSpringsB(nodeIndex).v(layerIndex) = False
                    End If

                    results.PassiveSpringsA(nodeIndex).v(layerIndex) = True
                    results.PassiveSpringsB(nodeIndex).v(layerIndex) = True

                    If results.RES.EL(nodeIndex) < rightGround Then

                        results.PassiveSpringsA(nodeIndex).v(layerIndex) = False
                        results.PassiveSpringsB(nodeIndex).v(layerIndex) = False

                    End If
                Next nodeIndex
                ' The anchor routine runs once per boundary, after the node flags are set, so it
                ' can change them. Any exception it throws is caught and discarded, and the loop
                ' continues to the next boundary.
                Try
                    If analysisOptions.Anchors IsNot Nothing Then
                        analysisOptions.Anchors.Item(0).DeactivateWallSpringsAboveCurrentWallTop(layerIndex, results, analysisOptions.Anchors, currentWallIndex, initialStageResults, analysisOptions.Walls.Item(currentWallIndex))
                    End If
                Catch ex As Exception

                End Try

            Next layerIndex

        End Sub


        '' for each stage set up the springs
        Public Shared Sub SetUp_SoilSpringStrengths_BASE_WithSoilZones(ByVal AnnotatedGlobalCrossSection As BoringHelpers.Boring,
                                                           ByRef InterpolatedResults As WallAnalysis.WallSolver,
                                                           ByRef Boundaries As List(Of StageListHelpers.StageSettings),
                                                           ByRef CurrentStage As FlowBoundaryHelpers.FlowSettings,
                                                           ByRef SoilParams As List(Of EarthPressure.SoilLayer2),
                                                           ByRef GlobalFS As SoilCodeDefaults.SoilCodeSet,
                                                           ByRef AnalysisOptions As SummaryTableBuilder.DesignSection,
                                                           ByRef useJ As Boolean,
                                                           ByRef currentWallIndex As Integer,
                                                           ByRef InitialStageSesults As WallAnalysis.RetainingWall,
                                                           ByRef currentSoils_col As List(Of EarthPressure.SoilLayer2),
                                                           ByRef currentTendons_col As List(Of ProfileStore.Profile))
            'we are solving springs at nodes
            Dim StageIndex As Integer
            ' Sets spring strengths for each boundary with soil zones applied, handing the
            ' per-node work to SetLeftSideSprings and SetRightSideSprings. It then applies the
            ' same IsActive, v and anchor rules as the gravity-wall method. StageIndex walks nodes
            ' and CenterIndex walks boundaries. BoundaryIndex stays 0, picking the first
            ' right-surface point, and BoundaryLetter picks the last left-surface point.
            Dim BoundaryIndex As Integer

            Dim CenterIndex As Integer
            Dim BoundaryLetter As Integer
            ' index of the last boundary
            Dim CountOfSoilRows As Integer
            CountOfSoilRows = Boundaries.Count - 1
            ' number of layers in the adjusted boring

            Dim NumberOfLayers As Integer

            Dim zConversionFactor As Double

            Dim yFactor As Double
            '<soilcode>
            Dim ApparentCohesion As Double
            Dim ApparentInternalFriction As Double

            '</soilcode>

            Dim OriginalCrossSection_D As New BoringHelpers.Boring(True, True)

            AnnotatedGlobalCrossSection.CopyTo(OriginalCrossSection_D, True, True)
            SoilModel.SoilZone.AdjustBoringForZones(OriginalCrossSection_D, 0, InitialStageSesults.X, SoilParams, AnalysisOptions.SoilZones)

            ' These factors use the same formulas as conversionFactor and kFactor in the
            ' gravity-wall method.
            zConversionFactor = BinaryResources.GetDouble(9) / AnalysisOptions.ProjectInfo.w
            yFactor = Math.Pow(AnalysisOptions.ProjectInfo.z, BinaryResources.GetDouble(11))

            ' First do springs on the load side
            For CenterIndex = 0 To CountOfSoilRows
                '<soilzone>
                AnnotatedGlobalCrossSection.CopyTo(OriginalCrossSection_D, True, True)
                ' Each boundary starts from a fresh copy of the annotated section, so zone changes
                ' made for one boundary do not build up into the next. The left side applies zones
                ' at the wall x, InitialStageSesults.X.
                SoilModel.SoilZone.AdjustBoringForZones(OriginalCrossSection_D, CenterIndex, InitialStageSesults.X, SoilParams, AnalysisOptions.SoilZones)
                NumberOfLayers = OriginalCrossSection_D.Nlayers
                '</soilzone>

                SetLeftSideSprings(OriginalCrossSection_D, CenterIndex, InterpolatedResults, SoilParams, Boundaries, GlobalFS, AnalysisOptions, currentSoils_col, currentTendons_col)

            Next CenterIndex


            For CenterIndex = 0 To CountOfSoilRows
                '<soilzone>
                AnnotatedGlobalCrossSection.CopyTo(OriginalCrossSection_D, True, True)
                ' The right side applies zones at this boundary's first right-surface X rather
                ' than the wall x, so the two sides can see different zone layouts. All left sides
                ' are set before any right side, and both loops reuse OriginalCrossSection_D.
                SoilModel.SoilZone.AdjustBoringForZones(OriginalCrossSection_D, CenterIndex, Boundaries(CenterIndex).RightSurface(0).X, SoilParams, AnalysisOptions.SoilZones)
                '</soilzone>
                SetRightSideSprings(OriginalCrossSection_D, CenterIndex, InterpolatedResults, SoilParams, Boundaries, GlobalFS, AnalysisOptions, currentSoils_col, currentTendons_col)
            Next CenterIndex

            For CenterIndex = 0 To CountOfSoilRows

                BoundaryLetter = Boundaries(CenterIndex).LeftSurface.GetUpperBound(0)

                BoundaryIndex = 0

                ' ApparentCohesion and ApparentInternalFriction receive the left and right water
                ' levels here. They are only compared with node elevations to clear v.
                ApparentCohesion = Boundaries(CenterIndex).WaterData.Z
                ApparentInternalFriction = Boundaries(CenterIndex).WaterData.PrimaryValue
                If Boundaries(CenterIndex).WaterData.UseWaterLine Then

                    ApparentCohesion = Boundaries(CenterIndex).WaterData.CustomSurface.Y_Surface(InterpolatedResults.RES.x)
                    ApparentInternalFriction = Boundaries(CenterIndex).WaterData.CustomSurface.Y_Surface(Boundaries(CenterIndex).RightSurface(0).X)
                End If
                'now if necessary we will deactivate the springs on the left or right side for UU analysis or for any other reason

                For StageIndex = 0 To InterpolatedResults.NodeCount
                    ' The useJ gating and the below/above/equal rules match the gravity-wall
                    ' method. A node exactly at a surface gets A on and B off.
                    If useJ = True Then

                        If InterpolatedResults.RES.EL(StageIndex) < Boundaries(CenterIndex).LeftSurface(BoundaryLetter).Y Then
                            InterpolatedResults.ActiveSpringsA(StageIndex).IsActive(CenterIndex) = False
                            InterpolatedResults.ActiveSpringsB(StageIndex).IsActive(CenterIndex) = False
                        End If

                        If InterpolatedResults.RES.EL(StageIndex) > Boundaries(CenterIndex).LeftSurface(BoundaryLetter).Y Then
                            InterpolatedResults.ActiveSpringsA(StageIndex).IsActive(CenterIndex) = True
                            InterpolatedResults.ActiveSpringsB(StageIndex).IsActive(CenterIndex) = True
                        End If

                        If InterpolatedResults.RES.EL(StageIndex) = Boundaries(CenterIndex).LeftSurface(BoundaryLetter).Y Then
                            InterpolatedResults.ActiveSpringsA(StageIndex).IsActive(CenterIndex) = True
                            InterpolatedResults.ActiveSpringsB(StageIndex).IsActive(CenterIndex) = False
                        End If

                        If InterpolatedResults.RES.EL(StageIndex) < Boundaries(CenterIndex).RightSurface(BoundaryIndex).Y Then
                            InterpolatedResults.PassiveSpringsA(StageIndex).IsActive(CenterIndex) = False
                            InterpolatedResults.PassiveSpringsB(StageIndex).IsActive(CenterIndex) = False
                        End If

                        If InterpolatedResults.RES.EL(StageIndex) > Boundaries(CenterIndex).RightSurface(BoundaryIndex).Y Then
                            InterpolatedResults.PassiveSpringsA(StageIndex).IsActive(CenterIndex) = True
                            InterpolatedResults.PassiveSpringsB(StageIndex).IsActive(CenterIndex) = True
                        End If

                        If InterpolatedResults.RES.EL(StageIndex) = Boundaries(CenterIndex).RightSurface(BoundaryIndex).Y Then
                            InterpolatedResults.PassiveSpringsA(StageIndex).IsActive(CenterIndex) = True
                            InterpolatedResults.PassiveSpringsB(StageIndex).IsActive(CenterIndex) = False

                        End If
                    End If
                    InterpolatedResults.ActiveSpringsA(StageIndex).v(CenterIndex) = True
                    InterpolatedResults.ActiveSpringsB(StageIndex).v(CenterIndex) = True
                    ' The comparison is strict, so a node exactly at the left water level keeps v
                    ' True.
                    If InterpolatedResults.RES.EL(StageIndex) < ApparentCohesion Then
                        InterpolatedResults.ActiveSpringsA(StageIndex).v(CenterIndex) = False
                        InterpolatedResults.ActiveSpringsB(StageIndex).v(CenterIndex) = False
                    End If

                    InterpolatedResults.PassiveSpringsA(StageIndex).v(CenterIndex) = True
                    InterpolatedResults.PassiveSpringsB(StageIndex).v(CenterIndex) = True


                    If InterpolatedResults.RES.EL(StageIndex) < ApparentInternalFriction Then
                        InterpolatedResults.PassiveSpringsA(StageIndex).v(CenterIndex) = False
                        InterpolatedResults.PassiveSpringsB(StageIndex).v(CenterIndex) = False
                    End If

                Next StageIndex
                ' Unlike the gravity-wall method, this also requires Anchors to be non-empty
                ' before Item(0) is read. Any other exception from the call is caught and
                ' discarded.
                Try
                    If AnalysisOptions.Anchors IsNot Nothing AndAlso AnalysisOptions.Anchors.Count > 0 Then
                        AnalysisOptions.Anchors.Item(0).DeactivateWallSpringsAboveCurrentWallTop(CenterIndex, InterpolatedResults, AnalysisOptions.Anchors, currentWallIndex, InitialStageSesults, AnalysisOptions.Walls.Item(currentWallIndex))
                    End If
                Catch ex As Exception

                End Try


            Next CenterIndex

        End Sub

    End Class
End Module
