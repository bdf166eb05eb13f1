' Builds per-stage soil strength and stiffness data for the wall solver's four spring sets, then
' sets per-stage activity and water-level flags on every solver node. The gravity-wall routine
' makes four passes over the nodes, filling ActiveSpringsB, ActiveSpringsA, PassiveSpringsB and
' PassiveSpringsA in that order. Each pass generates an equivalent boring from the first surface
' line at an X offset beside the wall, finds the layer at the node elevation, and derives factored
' friction angle and cohesion per stage. A final pass compares node elevations with each stage's
' surfaces and water levels. The zone routine instead passes a zone-adjusted copy of the base
' boring to SetLeftSideSprings and SetRightSideSprings for each stage, then runs the same flag
' pass.
Imports System.Math

Partial Friend Module SoilSpringSetup

    ''' <summary>
    ''' This sub routine populates the soil properties of each wall spring, on both sides of the wall and for each node elevation,
    ''' from the equivalent boring generated along the surface line at the spring location.
    ''' </summary>
    Public Sub SetUp_SoilSpringStrengthsCustomLayerLines_GravityWall(BaseBoring As BoringHelpers.Boring, ByRef Solver As WallAnalysis.WallSolver, ByRef StageSets As List(Of StageListHelpers.StageSettings), ByRef Flow As FlowBoundaryHelpers.FlowSettings, ByRef PropertyArray As List(Of EarthPressure.SoilLayer2), ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef Section As SummaryTableBuilder.DesignSection, ByRef UseTwoSides As Boolean, ByRef ETABS_Index As Integer, ByRef WallShape As WallStressCalculator.WallData, ByRef Wall As WallAnalysis.RetainingWall, ByRef zone2s As List(Of EarthPressure.SoilLayer2), ByRef Project As CountryLookup.ProjectModel)

        ' X1 and X2 are filled by reference from Find_RT_Xlimits_AtEL at each node elevation; X1
        ' drives the two active-side passes and X2 the two passive-side passes, each after its own
        ' offset.
        Dim X1 As Double, X2 As Double
        ' In the loops below N indexes StageSets and every per-stage spring array, while JL
        ' indexes solver nodes from the start index to Solver.NodeCount().
        Dim N As Integer, JL As Integer 'spring number, layer number
        Dim SoilIndex As Integer, LayerIndex As Integer
        ' LeftLast and RightFirst select the surface points whose Y each node elevation is
        ' compared with in the flag pass at the end.
        Dim LeftLast As Integer, RightFirst As Integer
        ' Partial factors are reset to the GetDouble(9) default at the start of every stage
        ' iteration, so a factor chosen for one stage never carries into the next.
        Dim FactorC As Double, FactorSu As Double, FactorFr As Double
        ' NList is the upper bound of every stage loop, so each spring receives one entry per
        ' stage up to this value.
        Dim NList As Integer = StageSets.Count - BinaryResources.GetInt(0)
        ' BoringLayerLine supplies the fallback soil: when no layer is found at a node, its layer
        ' at index GetInt(0) gives the soil type index.
        Dim BoringLayerLine As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
        Dim fi As Double, c As Double
        Dim StressFactor As Double, LengthFactor As Double
        ' YS and ZS hold the water elevations compared with node elevations for the active and
        ' passive sides in the flag pass.
        Dim YS As Double, ZS As Double
        Dim SpringLines As BoringHelpers.Boring
        Dim KL As Integer

        ' BoringLayerLine starts from BaseBoring's layers and serves as the fallback for the two
        ' active-side passes; the passive-side passes regenerate it first.
        BaseBoring.CopyTo(BoringLayerLine, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
        ' StressFactor divides every stress quantity written below: cohesion, undrained strength,
        ' unit weights and Kpy. Because it is inversely proportional to StressUnitFactor, doubling
        ' StressUnitFactor halves StressFactor and doubles each of those stored values.
        StressFactor = BinaryResources.GetDouble(9) / Section.ProjectInfo.StressUnitFactor
        ' LengthFactor is applied only to Kpy and grows with LengthUnitFactor raised to the power
        ' read from GetDouble(11).
        LengthFactor = Section.ProjectInfo.LengthUnitFactor ^ BinaryResources.GetDouble(11)
        ' SpringLines is a scratch boring that each GenerateEquivalentBoringAtX call overwrites,
        ' so its layers only describe the X of the latest call.
        SpringLines = New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

        '***********************************************SEC1************************************************
        For JL = BinaryResources.GetInt(1) To Solver.NodeCount() Step BinaryResources.GetInt(0)
            ' Only X1 is used in this pass; X2 is filled again in the passive-side passes.
            WallStressCalculator.Find_RT_Xlimits_AtEL(WallShape, Solver.RES.EL(JL), X1, X2)
            X1 += BinaryResources.GetDouble(451)
            ' The equivalent boring has to be regenerated before LayerAt_XYZ, because the layer
            ' lookup and the later Ko reads both go through SpringLines.
            Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BinaryResources.GetInt(1), X1, Section, SpringLines, PropertyArray, Project)
            ' This pass looks the layer up against PropertyArray, while the other three passes
            ' pass zone2s. A result below GetInt(1) means no layer was found and triggers the
            ' fallback in the stage loop.
            SoilIndex = UnitConversions.LayerAt_XYZ(CInt(X1), X1, Solver.RES.EL(JL), StageSets(BinaryResources.GetInt(1)), SpringLines, Wall, Section, BinaryResources.GetInt(1) <> 0, PropertyArray, Project)
            LayerIndex = SoilIndex
            ' LayerIndex is fixed per node, so every stage reads the same layer and stages differ
            ' only in their code factors and undrained settings.
            For N = BinaryResources.GetInt(1) To NList Step BinaryResources.GetInt(0)
                ' When the lookup failed, soil type and layer index both fall back to
                ' BoringLayerLine's layer at GetInt(0), so the Ko read below still gets a valid
                ' layer.
                If LayerIndex < BinaryResources.GetInt(1) Then
                    SoilIndex = BoringLayerLine.Layers(BinaryResources.GetInt(0)).SoilTypeIndex
                    LayerIndex = BinaryResources.GetInt(0)
                Else
                    SoilIndex = SpringLines.Layers(LayerIndex).SoilTypeIndex
                End If
                ' Undrained is written only for the soil type equal to GetInt(0); for other soil
                ' types this pass leaves whatever value the array already held.
                If PropertyArray(SoilIndex).SoilType = BinaryResources.GetInt(0) Then
                    Solver.ActiveSpringsB(JL).Undrained(N) = PropertyArray(SoilIndex).IsUndrained
                End If
                Solver.ActiveSpringsB(JL).SoilIndex(N) = SoilIndex
                Solver.ActiveSpringsB(JL).LayerIndex(N) = LayerIndex '  layer id number... simply to avoid again looking this up which takes a long time in loops.
                FactorC = BinaryResources.GetDouble(9)
                FactorSu = BinaryResources.GetDouble(9)
                FactorFr = BinaryResources.GetDouble(9)
                ' c starts as the unfactored cohesion in solver stress units; the branches and the
                ' soil-type switch below may replace it or divide it by FactorC.
                c = PropertyArray(SoilIndex).Cohesion / StressFactor
                ' First branch: the stage uses a soil code, the soil takes part in variation, and
                ' the UseMultipleCodes flag mapped to 1 or 0 equals GetInt(1). All three terms are
                ' evaluated because VB And does not short-circuit. Factors come from the stage's
                ' code column and case. The angle's tangent is divided by FactorFr: a tangent of
                ' 0.7 with FactorFr 1.25 becomes 0.56, giving fi = Atan(0.56) ≈ 0.510 rad.
                If StageSets(N).SoilCode_Use And PropertyArray(SoilIndex).UseInVariation And (If(StageSets(N).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1)) Then
                    FactorSu = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_Su
                    FactorC = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_C
                    FactorFr = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_Fr
                    ' The factored angle is read from zone2s at SoilIndex, while the unfactored
                    ' branch reads PropertyArray, so both lists must be indexed by the same soil
                    ' type index.
                    fi = Atan(Tan(zone2s(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorFr)
                ElseIf PropertyArray(SoilIndex).UseInVariation And StageSets(N).UseMultipleCodes Then
                    FactorSu = CodeSet.Cases(BinaryResources.GetInt(1)).F_Su
                    FactorC = CodeSet.Cases(BinaryResources.GetInt(1)).F_C
                    FactorFr = CodeSet.Cases(BinaryResources.GetInt(1)).F_Fr
                    fi = Atan(Tan(zone2s(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorFr)
                Else
                    fi = PropertyArray(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                    c = PropertyArray(SoilIndex).Cohesion / StressFactor
                End If
                ' Only soils whose SoilType equals GetInt(0) go through the stage's
                ' UndrainedAnalysis switch; every other soil type keeps fi and divides c by
                ' FactorC.
                If PropertyArray(SoilIndex).SoilType = BinaryResources.GetInt(0) Then
                    Solver.ActiveSpringsB(JL).SoilType(N) = BinaryResources.GetInt(0)
                    ' For an UndrainedAnalysis value outside 0 to 3, c and fi keep their values
                    ' from the branch above and c is not divided by FactorC.
                    Select Case StageSets(N).UndrainedAnalysis
                        Case 0
                            ' Drained case: cohesion of 30 with StressFactor 2 and FactorC 1.5
                            ' gives 30 / 2 / 1.5 = 10.
                            c /= FactorC
                        Case 1
                            ' Case 1 treats every soil of this type as undrained: fi becomes the
                            ' fixed GetDouble(8) value, and Su of 50 with FactorSu 1.25 and
                            ' StressFactor 2 gives c = 50 / (1.25 × 2) = 20.
                            fi = BinaryResources.GetDouble(8)
                            c = PropertyArray(SoilIndex).UndrainedShearStrength / (FactorSu * StressFactor)
                        Case 2
                            ' Case 2 switches to undrained strength only for soils flagged
                            ' IsUndrained; other soils keep c from the branch above without the
                            ' FactorC division.
                            If PropertyArray(SoilIndex).IsUndrained Then
                                c = PropertyArray(SoilIndex).UndrainedShearStrength / (FactorSu * StressFactor)
                                fi = BinaryResources.GetDouble(8)
                            End If
                        Case 3
                            ' Case 3 keeps a friction angle taken from FRu in zone2s, with its
                            ' tangent divided by FactorSu rather than FactorFr, and also uses the
                            ' factored undrained strength as c.
                            fi = Atan(Tan(zone2s(SoilIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorSu)
                            c = PropertyArray(SoilIndex).UndrainedShearStrength / (FactorSu * StressFactor)
                    End Select
                Else
                    c /= FactorC
                End If
                Solver.ActiveSpringsB(JL).Phi(N) = fi
                Solver.ActiveSpringsB(JL).Cohesion(N) = c
                Solver.ActiveSpringsB(JL).SoilIndex(N) = SoilIndex
                ' Both unit weights are converted to solver stress units with the same
                ' StressFactor used for cohesion.
                Solver.ActiveSpringsB(JL).GammaTotal(N) = PropertyArray(SoilIndex).UnitWeightTotal / StressFactor
                Solver.ActiveSpringsB(JL).GammaDry(N) = PropertyArray(SoilIndex).UnitWeightDry / StressFactor
                ' e50 is stored divided by the GetDouble(88) constant; it is not affected by the
                ' unit factors.
                Solver.ActiveSpringsB(JL).e50(N) = PropertyArray(SoilIndex).e50 / BinaryResources.GetDouble(88)
                ' Kpy converts the subgrade modulus using both StressFactor and LengthFactor; Kx
                ' below is stored without any conversion.
                Solver.ActiveSpringsB(JL).Kpy(N) = PropertyArray(SoilIndex).kReese / StressFactor * LengthFactor
                ' Ko is read from the boring layer rather than from the soil properties, so two
                ' layers that share a soil type can carry different Ko values.
                Solver.ActiveSpringsB(JL).Ko(N) = SpringLines.Layers(LayerIndex).Ko
                Solver.ActiveSpringsB(JL).Kx(N) = PropertyArray(SoilIndex).ShearStiffnessZ
            Next
            ' The OCR layer comes from a separate elevation lookup on SpringLines, not from
            ' LayerAt_XYZ, and a miss falls back to index GetInt(0).
            KL = SpringLines.LayerIndexAtEL(Solver.RES.EL(JL))
            If KL < BinaryResources.GetInt(1) Then KL = BinaryResources.GetInt(0)
            ' OCR has one slot per node, at GetInt(1), rather than one per stage.
            Solver.ActiveSpringsB(JL).OCR(BinaryResources.GetInt(1)) = SpringLines.Layers(KL).OCR
            ' SoilIndex here is the value from the last stage iteration, so InterfaceFriction
            ' reflects the soil chosen for the final stage.
            Solver.ActiveSpringsB(JL).InterfaceFriction = PropertyArray(SoilIndex).InterfaceFriction
            ' PressureAv receives the Poisson ratio here and is written again in the passive-B
            ' pass, whose value is the one that remains.
            Solver.PressureAv(JL) = PropertyArray(SoilIndex).PoissonRatio
        Next

        '***********************************************SEC2************************************************
        For JL = BinaryResources.GetInt(1) To Solver.NodeCount() Step BinaryResources.GetInt(0)
            ' Active-A pass: it uses the same X1 offset as the active-B pass but looks layers up
            ' against zone2s.
            WallStressCalculator.Find_RT_Xlimits_AtEL(WallShape, Solver.RES.EL(JL), X1, X2)
            X1 += BinaryResources.GetDouble(451)
            Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BinaryResources.GetInt(1), X1, Section, SpringLines, PropertyArray, Project)
            SoilIndex = UnitConversions.LayerAt_XYZ(CInt(X1), X1, Solver.RES.EL(JL), StageSets(BinaryResources.GetInt(1)), SpringLines, Wall, Section, BinaryResources.GetInt(1) <> 0, zone2s, Project)
            LayerIndex = SoilIndex
            ' A missing layer is clamped to GetInt(0) before the stage loop, so the Ko read below
            ' always has an index to use.
            If LayerIndex < BinaryResources.GetInt(1) Then LayerIndex = BinaryResources.GetInt(0)
            For N = BinaryResources.GetInt(1) To NList Step BinaryResources.GetInt(0)
                If LayerIndex < BinaryResources.GetInt(1) Then
                    SoilIndex = BoringLayerLine.Layers(BinaryResources.GetInt(0)).SoilTypeIndex
                Else
                    SoilIndex = SpringLines.Layers(LayerIndex).SoilTypeIndex
                End If
                Solver.ActiveSpringsA(JL).SoilIndex(N) = SoilIndex
                Solver.ActiveSpringsA(JL).LayerIndex(N) = LayerIndex '  layer id number... simply to avoid again looking this up which takes a long time in loops.
                ' Unlike the active-B pass, Undrained is written for every soil type: soils of
                ' other types get the GetInt(1) flag value, and soils of type GetInt(0) get
                ' IsUndrained.
                If PropertyArray(SoilIndex).SoilType <> BinaryResources.GetInt(0) Then
                    Solver.ActiveSpringsA(JL).Undrained(N) = BinaryResources.GetInt(1) <> 0
                Else
                    Solver.ActiveSpringsA(JL).Undrained(N) = PropertyArray(SoilIndex).IsUndrained
                End If
                FactorC = BinaryResources.GetDouble(9)
                FactorSu = BinaryResources.GetDouble(9)
                FactorFr = BinaryResources.GetDouble(9)
                c = PropertyArray(SoilIndex).Cohesion / StressFactor
                ' The factor selection and the undrained switch mirror the active-B pass line for
                ' line; a change to the strength rules has to be repeated in all four passes to
                ' keep the sides consistent.
                If StageSets(N).SoilCode_Use And PropertyArray(SoilIndex).UseInVariation And (If(StageSets(N).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1)) Then
                    FactorSu = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_Su
                    FactorC = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_C
                    FactorFr = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_Fr
                    fi = Atan(Tan(zone2s(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorFr)
                ElseIf PropertyArray(SoilIndex).UseInVariation And StageSets(N).UseMultipleCodes Then
                    FactorSu = CodeSet.Cases(BinaryResources.GetInt(1)).F_Su
                    FactorC = CodeSet.Cases(BinaryResources.GetInt(1)).F_C
                    FactorFr = CodeSet.Cases(BinaryResources.GetInt(1)).F_Fr
                    fi = Atan(Tan(zone2s(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorFr)
                Else
                    fi = PropertyArray(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                    c = PropertyArray(SoilIndex).Cohesion / StressFactor
                End If
                If PropertyArray(SoilIndex).SoilType = BinaryResources.GetInt(0) Then
                    Solver.ActiveSpringsA(JL).SoilType(N) = BinaryResources.GetInt(0)
                    Select Case StageSets(N).UndrainedAnalysis
                        Case 0
                            c /= FactorC
                        Case 1
                            fi = BinaryResources.GetDouble(8)
                            c = PropertyArray(SoilIndex).UndrainedShearStrength / (StressFactor * FactorSu)
                        Case 2
                            If PropertyArray(SoilIndex).IsUndrained Then
                                c = PropertyArray(SoilIndex).UndrainedShearStrength / (StressFactor * FactorSu)
                                fi = BinaryResources.GetDouble(8)
                            End If
                        Case 3
                            fi = Atan(Tan(zone2s(SoilIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorSu)
                            c = PropertyArray(SoilIndex).UndrainedShearStrength / (FactorSu * StressFactor)
                    End Select
                Else
                    c /= FactorC
                End If
                Solver.ActiveSpringsA(JL).Phi(N) = fi
                Solver.ActiveSpringsA(JL).Cohesion(N) = c
                Solver.ActiveSpringsA(JL).SoilIndex(N) = SoilIndex
                Solver.ActiveSpringsA(JL).GammaTotal(N) = PropertyArray(SoilIndex).UnitWeightTotal / StressFactor
                Solver.ActiveSpringsA(JL).GammaDry(N) = PropertyArray(SoilIndex).UnitWeightDry / StressFactor
                Solver.ActiveSpringsA(JL).e50(N) = PropertyArray(SoilIndex).e50 / BinaryResources.GetDouble(88)
                Solver.ActiveSpringsA(JL).Kpy(N) = PropertyArray(SoilIndex).kReese / StressFactor * LengthFactor
                Solver.ActiveSpringsA(JL).Ko(N) = SpringLines.Layers(LayerIndex).Ko
                Solver.ActiveSpringsA(JL).Kx(N) = PropertyArray(SoilIndex).ShearStiffnessZ
            Next
            ' SpringLines is regenerated at X1 before the OCR lookup, so the elevation search runs
            ' on a boring built at this node's X.
            Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BinaryResources.GetInt(1), X1, Section, SpringLines, PropertyArray, Project)
            KL = SpringLines.LayerIndexAtEL(Solver.RES.EL(JL))
            If KL < BinaryResources.GetInt(1) Then KL = BinaryResources.GetInt(0)
            Solver.ActiveSpringsA(JL).OCR(BinaryResources.GetInt(1)) = SpringLines.Layers(KL).OCR
            Solver.ActiveSpringsA(JL).InterfaceFriction = PropertyArray(SoilIndex).InterfaceFriction
        Next

        '***********************************************SEC3************************************************
        Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BinaryResources.GetInt(1), StageSets(BinaryResources.GetInt(1)).RightSurface(BinaryResources.GetInt(1)).X, Section, BoringLayerLine, PropertyArray, Project)
        BoringLayerLine.Nlayers()

        For JL = BinaryResources.GetInt(1) To Solver.NodeCount() Step BinaryResources.GetInt(0)
            ' Both limit outputs are passed the same variable, and the passive offset below is
            ' added to the value left in X2.
            WallStressCalculator.Find_RT_Xlimits_AtEL(WallShape, Solver.RES.EL(JL), X2, X2)
            X2 += BinaryResources.GetDouble(241)
            Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BinaryResources.GetInt(1), X2, Section, SpringLines, PropertyArray, Project)
            SoilIndex = UnitConversions.LayerAt_XYZ(CInt(X2), X2, Solver.RES.EL(JL), StageSets(BinaryResources.GetInt(1)), SpringLines, Wall, Section, BinaryResources.GetInt(1) <> 0, zone2s, Project)
            LayerIndex = SoilIndex
            If LayerIndex < BinaryResources.GetInt(1) Then LayerIndex = BinaryResources.GetInt(0)
            For N = BinaryResources.GetInt(1) To NList Step BinaryResources.GetInt(0)
                ' The fallback here tests SoilIndex. On the first stage it holds the LayerAt_XYZ
                ' result; on later stages it holds the soil type index chosen for the previous
                ' stage.
                If SoilIndex < BinaryResources.GetInt(1) Then
                    SoilIndex = BoringLayerLine.Layers(BinaryResources.GetInt(0)).SoilTypeIndex
                Else
                    SoilIndex = SpringLines.Layers(LayerIndex).SoilTypeIndex
                End If
                ' A second guard applies the fallback when the layer itself reports a soil type
                ' index below GetInt(1), so PropertyArray is never read at such an index.
                If SoilIndex < BinaryResources.GetInt(1) Then SoilIndex = BoringLayerLine.Layers(BinaryResources.GetInt(0)).SoilTypeIndex
                If PropertyArray(SoilIndex).SoilType = BinaryResources.GetInt(0) Then
                    ' As in the active-B pass, Undrained is written only for soils of type
                    ' GetInt(0).
                    Solver.PassiveSpringsB(JL).Undrained(N) = PropertyArray(SoilIndex).IsUndrained
                End If
                Solver.PassiveSpringsB(JL).SoilIndex(N) = SoilIndex
                Solver.PassiveSpringsB(JL).LayerIndex(N) = LayerIndex '  layer id number... simply to avoid again looking this up which takes a long time in loops.
                FactorC = BinaryResources.GetDouble(9)
                FactorSu = BinaryResources.GetDouble(9)
                FactorFr = BinaryResources.GetDouble(9)
                c = PropertyArray(SoilIndex).Cohesion / StressFactor
                ' The same three-way factor choice as the active passes: stage code column, then
                ' CodeSet case GetInt(1), then unfactored values.
                If StageSets(N).SoilCode_Use And PropertyArray(SoilIndex).UseInVariation And (If(StageSets(N).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1)) Then
                    FactorSu = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_Su
                    FactorC = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_C
                    FactorFr = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_Fr
                    fi = Atan(Tan(zone2s(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorFr)
                ElseIf PropertyArray(SoilIndex).UseInVariation And StageSets(N).UseMultipleCodes Then
                    FactorSu = CodeSet.Cases(BinaryResources.GetInt(1)).F_Su
                    FactorC = CodeSet.Cases(BinaryResources.GetInt(1)).F_C
                    FactorFr = CodeSet.Cases(BinaryResources.GetInt(1)).F_Fr
                    fi = Atan(Tan(zone2s(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorFr)
                Else
                    fi = PropertyArray(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                    c = PropertyArray(SoilIndex).Cohesion / StressFactor
                End If
                If PropertyArray(SoilIndex).SoilType = BinaryResources.GetInt(0) Then
                    Solver.PassiveSpringsB(JL).SoilType(N) = BinaryResources.GetInt(0)
                    ' The same UndrainedAnalysis switch as the active passes, applied to the
                    ' passive-B spring's stage entry.
                    Select Case StageSets(N).UndrainedAnalysis
                        Case 0
                            c /= FactorC
                        Case 1
                            fi = BinaryResources.GetDouble(8)
                            c = PropertyArray(SoilIndex).UndrainedShearStrength / (FactorSu * StressFactor)
                        Case 2
                            If PropertyArray(SoilIndex).IsUndrained Then
                                c = PropertyArray(SoilIndex).UndrainedShearStrength / (FactorSu * StressFactor)
                                fi = BinaryResources.GetDouble(8)
                            End If
                        Case 3
                            fi = Atan(Tan(zone2s(SoilIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorSu)
                            c = PropertyArray(SoilIndex).UndrainedShearStrength / (FactorSu * StressFactor)
                    End Select
                Else
                    c /= FactorC
                End If
                Solver.PassiveSpringsB(JL).Phi(N) = fi
                Solver.PassiveSpringsB(JL).Cohesion(N) = c
                Solver.PassiveSpringsB(JL).SoilIndex(N) = SoilIndex
                Solver.PassiveSpringsB(JL).GammaTotal(N) = PropertyArray(SoilIndex).UnitWeightTotal / StressFactor
                Solver.PassiveSpringsB(JL).GammaDry(N) = PropertyArray(SoilIndex).UnitWeightDry / StressFactor
                Solver.PassiveSpringsB(JL).e50(N) = PropertyArray(SoilIndex).e50 / BinaryResources.GetDouble(88)
                Solver.PassiveSpringsB(JL).Kpy(N) = PropertyArray(SoilIndex).kReese / StressFactor * LengthFactor
                Solver.PassiveSpringsB(JL).Ko(N) = SpringLines.Layers(LayerIndex).Ko
                Solver.PassiveSpringsB(JL).Kx(N) = PropertyArray(SoilIndex).ShearStiffnessZ
            Next
            ' SpringLines is regenerated at X2 so the OCR elevation lookup reads a boring built at
            ' this node's passive-side X.
            Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BinaryResources.GetInt(1), X2, Section, SpringLines, PropertyArray, Project)
            KL = SpringLines.LayerIndexAtEL(Solver.RES.EL(JL))
            If KL < BinaryResources.GetInt(1) Then KL = BinaryResources.GetInt(0)
            Solver.PassiveSpringsB(JL).OCR(BinaryResources.GetInt(1)) = SpringLines.Layers(KL).OCR
            Solver.PassiveSpringsB(JL).InterfaceFriction = PropertyArray(SoilIndex).InterfaceFriction
            ' This write replaces the Poisson ratio stored by the active-B pass, so PressureAv
            ' ends up describing the passive-B side.
            Solver.PressureAv(JL) = PropertyArray(SoilIndex).PoissonRatio
        Next

        '***********************************************SEC4************************************************
        For JL = BinaryResources.GetInt(1) To Solver.NodeCount() Step BinaryResources.GetInt(0)
            ' Passive-A pass: same X2 offset and zone2s lookup as the passive-B pass, writing to
            ' PassiveSpringsA and PressureAu.
            WallStressCalculator.Find_RT_Xlimits_AtEL(WallShape, Solver.RES.EL(JL), X2, X2)
            X2 += BinaryResources.GetDouble(241)
            Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BinaryResources.GetInt(1), X2, Section, SpringLines, PropertyArray, Project)
            SoilIndex = UnitConversions.LayerAt_XYZ(CInt(X2), X2, Solver.RES.EL(JL), StageSets(BinaryResources.GetInt(1)), SpringLines, Wall, Section, BinaryResources.GetInt(1) <> 0, zone2s, Project)
            LayerIndex = SoilIndex
            If LayerIndex < BinaryResources.GetInt(1) Then LayerIndex = BinaryResources.GetInt(0)
            For N = BinaryResources.GetInt(1) To NList Step BinaryResources.GetInt(0)
                If SoilIndex < BinaryResources.GetInt(1) Then
                    SoilIndex = BoringLayerLine.Layers(BinaryResources.GetInt(0)).SoilTypeIndex
                Else
                    SoilIndex = SpringLines.Layers(LayerIndex).SoilTypeIndex
                End If
                Solver.PassiveSpringsA(JL).SoilIndex(N) = SoilIndex
                Solver.PassiveSpringsA(JL).LayerIndex(N) = LayerIndex '  layer id number... simply to avoid again looking this up which takes a long time in loops.
                ' As in the active-A pass, Undrained is set for every soil type, not only for type
                ' GetInt(0).
                If PropertyArray(SoilIndex).SoilType <> BinaryResources.GetInt(0) Then
                    Solver.PassiveSpringsA(JL).Undrained(N) = BinaryResources.GetInt(1) <> 0
                Else
                    Solver.PassiveSpringsA(JL).Undrained(N) = PropertyArray(SoilIndex).IsUndrained
                End If
                FactorC = BinaryResources.GetDouble(9)
                FactorSu = BinaryResources.GetDouble(9)
                FactorFr = BinaryResources.GetDouble(9)
                c = PropertyArray(SoilIndex).Cohesion / StressFactor
                ' The strength rules again match the other three passes.
                If StageSets(N).SoilCode_Use And PropertyArray(SoilIndex).UseInVariation And (If(StageSets(N).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1)) Then
                    FactorSu = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_Su
                    FactorC = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_C
                    FactorFr = SoilCodeDefaults.Columns(StageSets(N).SoilCode_Index).Cases(StageSets(N).SoilCode_Case).F_Fr
                    fi = Atan(Tan(zone2s(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorFr)
                ElseIf PropertyArray(SoilIndex).UseInVariation And StageSets(N).UseMultipleCodes Then
                    FactorSu = CodeSet.Cases(BinaryResources.GetInt(1)).F_Su
                    FactorC = CodeSet.Cases(BinaryResources.GetInt(1)).F_C
                    FactorFr = CodeSet.Cases(BinaryResources.GetInt(1)).F_Fr
                    fi = Atan(Tan(zone2s(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorFr)
                Else
                    fi = PropertyArray(SoilIndex).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                    c = PropertyArray(SoilIndex).Cohesion / StressFactor
                End If
                If PropertyArray(SoilIndex).SoilType = BinaryResources.GetInt(0) Then
                    Solver.PassiveSpringsA(JL).SoilType(N) = BinaryResources.GetInt(0)
                    Select Case StageSets(N).UndrainedAnalysis
                        Case 0
                            c /= FactorC
                        Case 1
                            fi = BinaryResources.GetDouble(8)
                            c = PropertyArray(SoilIndex).UndrainedShearStrength / (StressFactor * FactorSu)
                        Case 2
                            If PropertyArray(SoilIndex).IsUndrained Then
                                c = PropertyArray(SoilIndex).UndrainedShearStrength / (StressFactor * FactorSu)
                                fi = BinaryResources.GetDouble(8)
                            End If
                        Case 3
                            fi = Atan(Tan(zone2s(SoilIndex).FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / FactorSu)
                            c = PropertyArray(SoilIndex).UndrainedShearStrength / (FactorSu * StressFactor)
                    End Select
                Else
                    c /= FactorC
                End If
                Solver.PassiveSpringsA(JL).Phi(N) = fi
                Solver.PassiveSpringsA(JL).Cohesion(N) = c
                Solver.PassiveSpringsA(JL).SoilIndex(N) = SoilIndex
                Solver.PassiveSpringsA(JL).GammaTotal(N) = PropertyArray(SoilIndex).UnitWeightTotal / StressFactor
                Solver.PassiveSpringsA(JL).GammaDry(N) = PropertyArray(SoilIndex).UnitWeightDry / StressFactor
                Solver.PassiveSpringsA(JL).e50(N) = PropertyArray(SoilIndex).e50 / BinaryResources.GetDouble(88)
                Solver.PassiveSpringsA(JL).Kpy(N) = PropertyArray(SoilIndex).kReese / StressFactor * LengthFactor
                Solver.PassiveSpringsA(JL).Ko(N) = SpringLines.Layers(LayerIndex).Ko
                Solver.PassiveSpringsA(JL).Kx(N) = PropertyArray(SoilIndex).ShearStiffnessZ
            Next
            ' No regeneration precedes this lookup, so it reads the SpringLines built at the top
            ' of this node's iteration.
            KL = SpringLines.LayerIndexAtEL(Solver.RES.EL(JL))
            If KL < BinaryResources.GetInt(1) Then KL = BinaryResources.GetInt(0)
            Solver.PassiveSpringsA(JL).OCR(BinaryResources.GetInt(1)) = SpringLines.Layers(KL).OCR
            Solver.PassiveSpringsA(JL).InterfaceFriction = PropertyArray(SoilIndex).InterfaceFriction
            ' PressureAu is written only in this pass, taking the Poisson ratio of the last
            ' stage's soil.
            Solver.PressureAu(JL) = PropertyArray(SoilIndex).PoissonRatio
        Next

        '***********************************************SEC5************************************************
        For N = BinaryResources.GetInt(1) To NList Step BinaryResources.GetInt(0)
            ' LeftLast is the upper bound of the stage's LeftSurface, so the active side compares
            ' against its last point, and the passive side against RightFirst.
            LeftLast = StageSets(N).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            RightFirst = BinaryResources.GetInt(1)
            ' By default the active-side water level is WaterData.Z and the passive-side level is
            ' WaterData.PrimaryValue.
            YS = StageSets(N).WaterData.Z
            ZS = StageSets(N).WaterData.PrimaryValue
            ' With a custom water line, both levels are read from that surface: the active level
            ' at the solver's x and the passive level at the stage's first right-surface X.
            If StageSets(N).WaterData.UseWaterLine Then
                YS = StageSets(N).WaterData.CustomSurface.Y_Surface(Solver.RES.x)
                ZS = StageSets(N).WaterData.CustomSurface.Y_Surface(StageSets(N).RightSurface(BinaryResources.GetInt(1)).X)
            End If
            For JL = BinaryResources.GetInt(1) To Solver.NodeCount() Step BinaryResources.GetInt(0)
                ' IsActive is set only when UseTwoSides is on; otherwise the flags keep whatever
                ' values they already held for this stage.
                If UseTwoSides Then
                    ' A node below the left surface gets the GetInt(0) flag on both active
                    ' springs, and a node above it gets the GetInt(1) flag.
                    If Solver.RES.EL(JL) < StageSets(N).LeftSurface(LeftLast).Y Then
                        Solver.ActiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                        Solver.ActiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                    End If
                    If Solver.RES.EL(JL) > StageSets(N).LeftSurface(LeftLast).Y Then
                        Solver.ActiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                        Solver.ActiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                    End If
                    ' A node exactly at the surface splits: spring A takes the above-surface value
                    ' and spring B the below-surface value.
                    If Solver.RES.EL(JL) = StageSets(N).LeftSurface(LeftLast).Y Then
                        Solver.ActiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                        Solver.ActiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                    End If

                    ' The passive springs follow the same three rules against the first
                    ' right-surface point.
                    If Solver.RES.EL(JL) < StageSets(N).RightSurface(RightFirst).Y Then
                        Solver.PassiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                        Solver.PassiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                    End If
                    If Solver.RES.EL(JL) > StageSets(N).RightSurface(RightFirst).Y Then
                        Solver.PassiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                        Solver.PassiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                    End If
                    If Solver.RES.EL(JL) = StageSets(N).RightSurface(RightFirst).Y Then
                        Solver.PassiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                        Solver.PassiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                    End If
                End If

                ' IsAboveSurface is first set to the GetInt(1) value and replaced only for nodes
                ' strictly below YS, so a node exactly at the water level keeps the first value.
                Solver.ActiveSpringsA(JL).IsAboveSurface(N) = BinaryResources.GetInt(1) <> 0
                Solver.ActiveSpringsB(JL).IsAboveSurface(N) = BinaryResources.GetInt(1) <> 0
                If Solver.RES.EL(JL) < YS Then
                    Solver.ActiveSpringsA(JL).IsAboveSurface(N) = BinaryResources.GetInt(0) <> 0
                    Solver.ActiveSpringsB(JL).IsAboveSurface(N) = BinaryResources.GetInt(0) <> 0
                End If

                Solver.PassiveSpringsA(JL).IsAboveSurface(N) = BinaryResources.GetInt(1) <> 0
                Solver.PassiveSpringsB(JL).IsAboveSurface(N) = BinaryResources.GetInt(1) <> 0
                ' The passive side uses ZS in the same way.
                If Solver.RES.EL(JL) < ZS Then
                    Solver.PassiveSpringsA(JL).IsAboveSurface(N) = BinaryResources.GetInt(0) <> 0
                    Solver.PassiveSpringsB(JL).IsAboveSurface(N) = BinaryResources.GetInt(0) <> 0
                End If
            Next 'layer

            ' Any exception raised while deactivating anchored springs is caught and discarded, so
            ' the stage loop continues and the flags keep the values set above.
            Try
                If Section.Anchors IsNot Nothing Then
                    ' Anchor deactivation runs after the flags are set, so it can override
                    ' IsActive for nodes above the current wall top in this stage.
                    Section.Anchors(BinaryResources.GetInt(1)).DeactivateWallSpringsAboveCurrentWallTop(N, Solver, Section.Anchors, ETABS_Index, Wall, Section.Walls(ETABS_Index))
                End If

            Catch ex As Exception

            End Try

        Next 'spring number

    End Sub

    ''' <summary>
    ''' Sets up the left and right side springs from the boring adjusted for the soil zones of each stage,
    ''' then flags the springs as active and above the surface for each stage.
    ''' </summary>
    Public Sub SetUp_SoilSpringStrengths_BASE_WithSoilZones(BaseBoring As BoringHelpers.Boring, ByRef Solver As WallAnalysis.WallSolver, ByRef StageSets As List(Of StageListHelpers.StageSettings), ByRef Flow As FlowBoundaryHelpers.FlowSettings, ByRef PropertyArray As List(Of EarthPressure.SoilLayer2), ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef Section As SummaryTableBuilder.DesignSection, ByRef UseTwoSides As Boolean, ByRef ETABS_Index As Integer, ByRef Wall As WallAnalysis.RetainingWall, ByRef zone2s As List(Of EarthPressure.SoilLayer2), ByRef Profiles As List(Of ProfileStore.Profile))

        ' N indexes stages and JL indexes solver nodes, as in the gravity-wall routine.
        Dim N As Integer, JL As Integer 'spring number, layer number
        Dim LeftLast As Integer, RightFirst As Integer
        ' NList bounds the three stage loops below.
        Dim NList As Integer = StageSets.Count - BinaryResources.GetInt(0)
        Dim YS As Double, ZS As Double
        ' ZoneBoring is rebuilt from BaseBoring for each stage, so zone edits made for one stage
        ' never carry into the next.
        Dim ZoneBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

        BaseBoring.CopyTo(ZoneBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
        ' This adjustment for stage GetInt(1) at Wall.X is repeated inside the first loop, which
        ' recopies the boring before each stage.
        SoilModel.SoilZone.AdjustBoringForZones(ZoneBoring, BinaryResources.GetInt(1), Wall.X, PropertyArray, Section.SoilZones)

        For N = BinaryResources.GetInt(1) To NList Step BinaryResources.GetInt(0)
            BaseBoring.CopyTo(ZoneBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            ' The left side is adjusted for the stage's zones at the wall's X.
            SoilModel.SoilZone.AdjustBoringForZones(ZoneBoring, N, Wall.X, PropertyArray, Section.SoilZones)
            ZoneBoring.Nlayers()
            ' SetLeftSideSprings receives the stage-specific boring and stage number N, so it
            ' fills only that stage's entries.
            SetLeftSideSprings(ZoneBoring, N, Solver, PropertyArray, StageSets, CodeSet, Section, zone2s, Profiles)
        Next

        For N = BinaryResources.GetInt(1) To NList Step BinaryResources.GetInt(0)
            BaseBoring.CopyTo(ZoneBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            ' The right side is adjusted at the stage's first right-surface X rather than at the
            ' wall's X, so zones are evaluated where the passive boring sits.
            SoilModel.SoilZone.AdjustBoringForZones(ZoneBoring, N, StageSets(N).RightSurface(BinaryResources.GetInt(1)).X, PropertyArray, Section.SoilZones)
            SetRightSideSprings(ZoneBoring, N, Solver, PropertyArray, StageSets, CodeSet, Section, zone2s, Profiles)
        Next

        ' The flag pass is identical to the gravity-wall routine: IsActive against the left and
        ' right surfaces when UseTwoSides is on, then IsAboveSurface against the water levels.
        For N = BinaryResources.GetInt(1) To NList Step BinaryResources.GetInt(0)
            LeftLast = StageSets(N).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            RightFirst = BinaryResources.GetInt(1)
            YS = StageSets(N).WaterData.Z
            ZS = StageSets(N).WaterData.PrimaryValue
            If StageSets(N).WaterData.UseWaterLine Then
                YS = StageSets(N).WaterData.CustomSurface.Y_Surface(Solver.RES.x)
                ZS = StageSets(N).WaterData.CustomSurface.Y_Surface(StageSets(N).RightSurface(BinaryResources.GetInt(1)).X)
            End If
            For JL = BinaryResources.GetInt(1) To Solver.NodeCount() Step BinaryResources.GetInt(0)
                If UseTwoSides Then
                    If Solver.RES.EL(JL) < StageSets(N).LeftSurface(LeftLast).Y Then
                        Solver.ActiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                        Solver.ActiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                    End If
                    If Solver.RES.EL(JL) > StageSets(N).LeftSurface(LeftLast).Y Then
                        Solver.ActiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                        Solver.ActiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                    End If
                    If Solver.RES.EL(JL) = StageSets(N).LeftSurface(LeftLast).Y Then
                        Solver.ActiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                        Solver.ActiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                    End If

                    If Solver.RES.EL(JL) < StageSets(N).RightSurface(RightFirst).Y Then
                        Solver.PassiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                        Solver.PassiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                    End If
                    If Solver.RES.EL(JL) > StageSets(N).RightSurface(RightFirst).Y Then
                        Solver.PassiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                        Solver.PassiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                    End If
                    If Solver.RES.EL(JL) = StageSets(N).RightSurface(RightFirst).Y Then
                        Solver.PassiveSpringsA(JL).IsActive(N) = BinaryResources.GetInt(1) <> 0
                        Solver.PassiveSpringsB(JL).IsActive(N) = BinaryResources.GetInt(0) <> 0
                    End If
                End If

                Solver.ActiveSpringsA(JL).IsAboveSurface(N) = BinaryResources.GetInt(1) <> 0
                Solver.ActiveSpringsB(JL).IsAboveSurface(N) = BinaryResources.GetInt(1) <> 0
                If Solver.RES.EL(JL) < YS Then
                    Solver.ActiveSpringsA(JL).IsAboveSurface(N) = BinaryResources.GetInt(0) <> 0
                    Solver.ActiveSpringsB(JL).IsAboveSurface(N) = BinaryResources.GetInt(0) <> 0
                End If

                Solver.PassiveSpringsA(JL).IsAboveSurface(N) = BinaryResources.GetInt(1) <> 0
                Solver.PassiveSpringsB(JL).IsAboveSurface(N) = BinaryResources.GetInt(1) <> 0
                If Solver.RES.EL(JL) < ZS Then
                    Solver.PassiveSpringsA(JL).IsAboveSurface(N) = BinaryResources.GetInt(0) <> 0
                    Solver.PassiveSpringsB(JL).IsAboveSurface(N) = BinaryResources.GetInt(0) <> 0
                End If
            Next 'layer

            Try
                ' Deactivation is also skipped when Section.Anchors has no more than GetInt(1)
                ' entries, and any exception inside is discarded.
                If Section.Anchors IsNot Nothing AndAlso Section.Anchors.Count > BinaryResources.GetInt(1) Then
                    Section.Anchors(BinaryResources.GetInt(1)).DeactivateWallSpringsAboveCurrentWallTop(N, Solver, Section.Anchors, ETABS_Index, Wall, Section.Walls(ETABS_Index))
                End If

            Catch ex As Exception

            End Try

        Next 'spring number

    End Sub

End Module
