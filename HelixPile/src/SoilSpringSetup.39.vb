' Builds the soil springs of a wall solver for every stage listed in ActiveBorings. The main
' routine generates an equivalent boring from the first surface line, once at the wall's x and
' once at the first point of stage 0's right surface. For each stage it makes a fresh copy of that
' boring, adjusts the copy for soil zones, and passes it to SetLeftSideSprings or
' SetRightSideSprings. SetLeftSideSprings matches each solver node to a boring layer and writes
' factored friction, cohesion and other layer values into the A and B active spring sets at that
' stage's slot. A final pass for each stage sets active and fixed flags from surface and water
' elevations, then lets the anchors switch off springs above the wall top.
Partial Module SoilSpringSetup

    ''' <summary>
    ''' All left-side stages run first, then all right-side stages, then the flag pass. Stage
    ''' wall_i's properties go to index wall_i of the per-stage spring arrays. The generated boring
    ''' is shared by both side loops, so the order of the two generation calls and their loops must
    ''' stay as it is.
    ''' </summary>
    Public Sub SetUp_SoilSpringStrengthsCustomLayerLines_WithSoilZones(ByVal BoringSPT As BoringHelpers.Boring,
                                           ByRef SupportSystem As WallAnalysis.WallSolver,
                                           ByRef ActiveBorings As List(Of StageListHelpers.StageSettings),
                                           ByRef ActiveIndexes As FlowBoundaryHelpers.FlowSettings,
                                           ByRef SoilProperties As List(Of EarthPressure.SoilLayer2),
                                           ByRef CorrelationSet As SoilCodeDefaults.SoilCodeSet,
                                           ByRef designSection As SummaryTableBuilder.DesignSection,
                                           ByRef ComputeSuAtRankine As Boolean,
                                           ByRef StageIndex As Integer,
                                           ByRef ExcavationSide As WallAnalysis.RetainingWall,
                                           ByRef StructuralSoilGroup As List(Of EarthPressure.SoilLayer2),
                                           ByRef UserDefinedSoilProperties As CountryLookup.ProjectModel)

        ' InterpolatedBoring is the working copy that zone adjustment edits.
        ' InterpolatedLeftSoilCondition holds the generated boring: first the left one, then the
        ' right one.
        Dim InterpolatedBoring As New BoringHelpers.Boring(False, False)
        Dim InterpolatedLeftSoilCondition As New BoringHelpers.Boring(False, False)

        Call BoringSPT.CopyTo(InterpolatedBoring, False, False)
        Call InterpolatedBoring.Nlayers()

        ' max_i is the last stage index. With an empty ActiveBorings none of the three stage loops
        ' run, and only the left boring is generated, because the right-side generation reads
        ' ActiveBorings(0).
        Dim max_i As Integer = ActiveBorings.Count - 1

        Dim Bo As Double = 1 / designSection.ProjectInfo.UnitsScale
        Dim n As Double = designSection.ProjectInfo.UnitsCoeff ^ BinaryResources.GetDouble(11)

        Dim LeftSurfLine As SurfaceLineModule.SurfaceLine = designSection.SurfaceLines(0)

        ' The left boring is generated once at the wall node x, SupportSystem.RES.x. Any
        ' difference between stages on this side comes only from AdjustBoringForZones.
        Call LeftSurfLine.GenerateEquivalentBoringAtX(0,
                                          SupportSystem.RES.x,
                                          designSection,
                                          InterpolatedLeftSoilCondition,
                                          SoilProperties,
                                          UserDefinedSoilProperties)

        For wall_i = 0 To max_i

            ' Each stage starts from a fresh copy of the generated boring. Without this, one
            ' stage's zone edits would carry into the next stage.
            Call InterpolatedLeftSoilCondition.CopyTo(InterpolatedBoring, False, False)

            ' Zones are applied for stage wall_i at ExcavationSide.X before the springs read the
            ' layers, so the springs see the zone-adjusted layering.
            Call SoilModel.SoilZone.AdjustBoringForZones(InterpolatedBoring, wall_i, ExcavationSide.X, SoilProperties, designSection.SoilZones)
            Call SetLeftSideSprings(InterpolatedBoring, wall_i, SupportSystem, SoilProperties, ActiveBorings, CorrelationSet, designSection, StructuralSoilGroup, UserDefinedSoilProperties.SuProfiles)

        Next

        ' The right boring overwrites the left one in the same holder. That is why every left-side
        ' stage must finish before this call.
        Dim RightSurfLine As SurfaceLineModule.SurfaceLine = designSection.SurfaceLines(0)

        ' The x position comes from stage 0's right surface, so every stage on this side uses the
        ' same generated boring.
        Call RightSurfLine.GenerateEquivalentBoringAtX(0,
                                          ActiveBorings(0).RightSurface(0).X,
                                          designSection,
                                          InterpolatedLeftSoilCondition,
                                          SoilProperties,
                                          UserDefinedSoilProperties)

        For wall_i = 0 To max_i


            Call InterpolatedLeftSoilCondition.CopyTo(InterpolatedBoring, False, False)

            ' Zone adjustment uses the same stage-0 right x for each stage, but it passes wall_i
            ' so zones for that stage apply.
            Call SoilModel.SoilZone.AdjustBoringForZones(InterpolatedBoring, wall_i, ActiveBorings(0).RightSurface(0).X, SoilProperties, designSection.SoilZones)
            Call SetRightSideSprings(InterpolatedBoring, wall_i, SupportSystem, SoilProperties, ActiveBorings, CorrelationSet, designSection, StructuralSoilGroup, UserDefinedSoilProperties.SuProfiles)


        Next

        ' The flag pass runs after both side passes, once for each stage.
        For wall_i = 0 To max_i

            ' NNq is the last point of the stage's left surface and NNL is the first point of its
            ' right surface. Their Y values are the cut-off elevations for the active and passive
            ' flags.
            Dim NNq As Integer = ActiveBorings(wall_i).LeftSurface.GetUpperBound(0)
            Dim NNL As Integer = 0
            ' U is the water level on the active side and U2 the water level on the passive side.
            ' They come from the stage's fixed water values unless a water line is used.
            Dim U As Double = ActiveBorings(wall_i).WaterData.Z
            Dim U2 As Double = ActiveBorings(wall_i).WaterData.PrimaryValue

            ' When a water line is used, it is evaluated at the wall x for the active side and at
            ' the stage's first right-surface x for the passive side.
            If ActiveBorings(wall_i).WaterData.UseWaterLine Then
                U = ActiveBorings(wall_i).WaterData.CustomSurface.Y_Surface(SupportSystem.RES.x)
                U2 = ActiveBorings(wall_i).WaterData.CustomSurface.Y_Surface(ActiveBorings(wall_i).RightSurface(0).X)
            End If

            ' The loop includes NodeCount itself, so every node array holds NodeCount + 1 entries.
            For TB = 0 To SupportSystem.NodeCount
                ' IsActive is written only when the caller passes ComputeSuAtRankine as True.
                ' Otherwise the flags keep their earlier values.
                If ComputeSuAtRankine Then
                    ' Worked example for a left surface at Y = 10: a node at EL 12 sets A and B
                    ' True, a node at EL 8 sets both False, and a node at exactly EL 10 sets A
                    ' True and B False. The three tests exclude each other, so exactly one of them
                    ' applies.
                    If SupportSystem.RES.EL(TB) < ActiveBorings(wall_i).LeftSurface(NNq).Y Then

                        SupportSystem.ActiveSpringsA(TB).IsActive(wall_i) = False
                        SupportSystem.ActiveSpringsB(TB).IsActive(wall_i) = False

                    End If
                    If SupportSystem.RES.EL(TB) > ActiveBorings(wall_i).LeftSurface(NNq).Y Then

                        SupportSystem.ActiveSpringsA(TB).IsActive(wall_i) = True
                        SupportSystem.ActiveSpringsB(TB).IsActive(wall_i) = True

                    End If

                    If SupportSystem.RES.EL(TB) = ActiveBorings(wall_i).LeftSurface(NNq).Y Then
                        SupportSystem.ActiveSpringsA(TB).IsActive(wall_i) = True
                        SupportSystem.ActiveSpringsB(TB).IsActive(wall_i) = False
                    End If

                    ' The passive springs follow the same three-way rule, using the first point of
                    ' the right surface.
                    If SupportSystem.RES.EL(TB) < ActiveBorings(wall_i).RightSurface(NNL).Y Then

                        SupportSystem.PassiveSpringsA(TB).IsActive(wall_i) = False
                        SupportSystem.PassiveSpringsB(TB).IsActive(wall_i) = False

                    End If
                    If SupportSystem.RES.EL(TB) > ActiveBorings(wall_i).RightSurface(NNL).Y Then

                        SupportSystem.PassiveSpringsA(TB).IsActive(wall_i) = True
                        SupportSystem.PassiveSpringsB(TB).IsActive(wall_i) = True

                    End If

                    If SupportSystem.RES.EL(TB) = ActiveBorings(wall_i).RightSurface(NNL).Y Then
                        SupportSystem.PassiveSpringsA(TB).IsActive(wall_i) = True
                        SupportSystem.PassiveSpringsB(TB).IsActive(wall_i) = False
                    End If

                End If

                ' IsFixed defaults to True and is cleared only strictly below the water level.
                ' With U = 4, a node at EL 3 becomes False while a node at EL 4 stays True.
                SupportSystem.ActiveSpringsA(TB).IsFixed(wall_i) = True
                SupportSystem.ActiveSpringsB(TB).IsFixed(wall_i) = True

                If SupportSystem.RES.EL(TB) < U Then
                    SupportSystem.ActiveSpringsA(TB).IsFixed(wall_i) = False
                    SupportSystem.ActiveSpringsB(TB).IsFixed(wall_i) = False
                End If

                SupportSystem.PassiveSpringsA(TB).IsFixed(wall_i) = True
                SupportSystem.PassiveSpringsB(TB).IsFixed(wall_i) = True

                ' The passive side compares against U2, which can differ from U when the water
                ' line or the primary value sets a different passive level.
                If SupportSystem.RES.EL(TB) < U2 Then

                    SupportSystem.PassiveSpringsA(TB).IsFixed(wall_i) = False
                    SupportSystem.PassiveSpringsB(TB).IsFixed(wall_i) = False
                End If

            Next

            ' Any exception from the anchor call is caught and dropped, so the loop still
            ' continues with the next stage.
            Try

                If Not designSection.Anchors Is Nothing Then

                    ' The first anchor gets the whole anchor list. It uses StageIndex and
                    ' Walls(StageIndex) for every wall_i, while wall_i picks the spring slot.
                    Call designSection.Anchors(0).DeactivateWallSpringsAboveCurrentWallTop(wall_i,
                                                                                   SupportSystem,
                                                                              designSection.Anchors,
                                                                              StageIndex,
                                                                              ExcavationSide,
                                                                              designSection.Walls(StageIndex))


                End If

            Catch ex As Exception

            End Try


        Next

    End Sub

    ''' <summary>
    ''' Writes the left-side spring values for stage slot ActiveIndexes from BoringSPT's layers,
    ''' read from index 1 up to Nlayers. SoilProperties and StructuralSoilGroup are both indexed by
    ''' each layer's SoilTypeIndex, so they must line up entry for entry. With one layer, every node
    ''' gets that layer. With more, the B set and then the A set are filled in separate top-down
    ''' passes. With zero layers nothing is written.
    ''' </summary>
    Public Sub SetLeftSideSprings(ByRef BoringSPT As BoringHelpers.Boring,
                                  ByRef ActiveIndexes As Integer,
                                  ByRef SupportSystem As WallAnalysis.WallSolver,
                                  ByRef SoilProperties As List(Of EarthPressure.SoilLayer2),
                                  ByRef ActiveBorings As List(Of StageListHelpers.StageSettings),
                                  ByRef CorrelationSet As SoilCodeDefaults.SoilCodeSet,
                                  ByRef designSection As SummaryTableBuilder.DesignSection,
                                  ByRef StructuralSoilGroup As List(Of EarthPressure.SoilLayer2),
                                  ByRef SuProfiles As List(Of ProfileStore.Profile))


        Dim c1 As Boolean
        Dim ComputeSuAtRankine As Boolean
        Dim ComputeSuAtRankine_B As Boolean
        Dim ComputeSuAtRankine_A As Boolean

        Dim n As Integer = BoringSPT.Nlayers

        Dim NSoil As Integer = 1

        Dim FR As Double

        Dim Coeff_c As Double
        Dim Bo As Double
        Dim n2 As Double

        ' Bo divides the strengths and unit weights, and n2 scales the stiffness. Both come from
        ' the project's unit settings.
        Bo = 1 / designSection.ProjectInfo.UnitsScale
        n2 = designSection.ProjectInfo.UnitsCoeff ^ BinaryResources.GetDouble(11)

        ' c1 enables the Su profile adjustment further down, and only when the design section has
        ' at least one Su profile tag.
        If designSection.SuProfileTags.Count > 0 Then
            c1 = True
        End If

        ' Single-layer case: layer 1 fills A and B at every node.
        If n = 1 Then
            Try
                For i1 = 0 To SupportSystem.NodeCount
                    SupportSystem.ActiveSpringsA(i1).SoilIndex(ActiveIndexes) = BoringSPT.Layers(NSoil).SoilTypeIndex
                    SupportSystem.ActiveSpringsB(i1).SoilIndex(ActiveIndexes) = BoringSPT.Layers(NSoil).SoilTypeIndex
                    SupportSystem.ActiveSpringsA(i1).LayerIds(ActiveIndexes) = 1
                    SupportSystem.ActiveSpringsB(i1).LayerIds(ActiveIndexes) = 1

                    ' Only soil type 1 takes IsDrained from the layer's IsUndrained value. Every
                    ' other type gets False.
                    If Not SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).SoilType = 1 Then
                        SupportSystem.ActiveSpringsA(i1).IsDrained(ActiveIndexes) = False
                        SupportSystem.ActiveSpringsB(i1).IsDrained(ActiveIndexes) = False
                    Else
                        SupportSystem.ActiveSpringsA(i1).IsDrained(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).IsUndrained
                        SupportSystem.ActiveSpringsB(i1).IsDrained(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).IsUndrained
                    End If

                    ' The factors start at 1, so the unfactored branch and the clay cases leave
                    ' the strengths as entered.
                    Dim F_Su As Double = 1
                    Dim F_C As Double = 1
                    Dim F_Fr As Double = 1

                    ' Coeff_c is reset for each node to the layer cohesion in solver units, before
                    ' any factor is applied.
                    Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).Cohesion / Bo

                    ' Factors come from the stage's selected column and case in SoilCodeDefaults
                    ' only when the stage uses a soil code, the layer takes part in variation, and
                    ' multiple codes are off. VB's And evaluates all three conditions.
                    If ActiveBorings(ActiveIndexes).SoilCode_Use And SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UseInVariation And ActiveBorings(ActiveIndexes).UseMultipleCodes = False Then
                        F_Su = SoilCodeDefaults.Columns(ActiveBorings(ActiveIndexes).SoilCode_Index).Cases(ActiveBorings(ActiveIndexes).SoilCode_Case).F_Su
                        F_C = SoilCodeDefaults.Columns(ActiveBorings(ActiveIndexes).SoilCode_Index).Cases(ActiveBorings(ActiveIndexes).SoilCode_Case).F_C
                        F_Fr = SoilCodeDefaults.Columns(ActiveBorings(ActiveIndexes).SoilCode_Index).Cases(ActiveBorings(ActiveIndexes).SoilCode_Case).F_Fr

                        ' The factor divides the tangent, not the angle. If the tangent of the
                        ' converted angle is 0.60 and F_Fr is 1.2, the factored tangent is 0.50
                        ' and FR = Atan(0.5) ≈ 0.4636 rad. In this branch the angle comes from
                        ' StructuralSoilGroup.
                        FR = Math.Atan(Math.Tan(StructuralSoilGroup(BoringSPT.Layers(NSoil).SoilTypeIndex).FrictionAngle * NumericsDefinitions.rad / NumericsDefinitions._180) / F_Fr)
                    ElseIf SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UseInVariation And ActiveBorings(ActiveIndexes).UseMultipleCodes Then
                        F_Su = CorrelationSet.Cases(0).F_Su
                        F_C = CorrelationSet.Cases(0).F_C
                        F_Fr = CorrelationSet.Cases(0).F_Fr

                        FR = Math.Atan(Math.Tan(StructuralSoilGroup(BoringSPT.Layers(NSoil).SoilTypeIndex).FrictionAngle * NumericsDefinitions.rad / NumericsDefinitions._180) / F_Fr)
                    Else
                        ' In the unfactored branch the friction angle comes from SoilProperties
                        ' rather than StructuralSoilGroup.
                        FR = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).FrictionAngle * NumericsDefinitions.rad / NumericsDefinitions._180
                        Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).Cohesion / Bo
                    End If

                    ' For type 1 soils, the stage's UndrainedAnalysis mode picks how FR and
                    ' Coeff_c are finally set. Any value outside 0 to 3 leaves cohesion without
                    ' the F_C division.
                    If SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).SoilType = 1 Then 'Undrained Clay
                        SupportSystem.ActiveSpringsA(i1).SoilType(ActiveIndexes) = 1
                        SupportSystem.ActiveSpringsB(i1).SoilType(ActiveIndexes) = 1

                        Select Case ActiveBorings(ActiveIndexes).UndrainedAnalysis

                            Case 0 'Drained
                                ' Mode 0 keeps the friction angle and divides cohesion by F_C.
                                Coeff_c = Coeff_c / F_C
                            Case 1
                                ' Mode 1 sets FR to PIO4 and uses the undrained shear strength.
                                ' For example, Su = 50, Bo = 1 and F_Su = 1.25 give Coeff_c = 40.
                                ' It also raises the flag that enables the Su profile adjustment.
                                FR = NumericsDefinitions.PIO4
                                Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UndrainedShearStrength / (Bo * F_Su)
                                ComputeSuAtRankine = True

                            Case 2
                                ' Mode 2 applies the mode 1 values only to layers marked
                                ' IsUndrained. Other type 1 layers keep the friction angle and the
                                ' cohesion without F_C.
                                If SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).IsUndrained Then
                                    Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UndrainedShearStrength / (Bo * F_Su)
                                    FR = NumericsDefinitions.PIO4
                                    ComputeSuAtRankine = True
                                End If

                            Case 3
                                ' Mode 3 divides the tangent of FRu by F_Su, not F_Fr, and takes
                                ' cohesion from Su. It does not raise the Su profile flag.
                                FR = Math.Atan(Math.Tan(StructuralSoilGroup(BoringSPT.Layers(NSoil).SoilTypeIndex).FRu * NumericsDefinitions.rad / NumericsDefinitions._180) / F_Su)
                                Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UndrainedShearStrength / (F_Su * Bo)
                        End Select

                    Else
                        ' Non-clay soils always have cohesion divided by F_C, which is 1 when no
                        ' factor branch applied.
                        Coeff_c = Coeff_c / F_C
                    End If


                    ' Rock layers (type 16) with a strength model above 0 pass the at-rest value
                    ' for this node and stage, F_Su, FR and Coeff_c to SetFrictionAndCohesion.
                    ' This happens right before FR and Coeff_c are stored.
                    If SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).SoilType = 16 AndAlso SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).RockStrengthModel > 0 Then
                        RockShearModels.ShearStrength.SetFrictionAndCohesion(SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex), SupportSystem.AtRestV(i1, ActiveIndexes), F_Su, FR, Coeff_c)
                    End If

                    ' FR is stored in VoidRatio and Coeff_c in Cohesion, both at the stage slot.
                    SupportSystem.ActiveSpringsA(i1).SoilIndex(ActiveIndexes) = BoringSPT.Layers(NSoil).SoilTypeIndex
                    SupportSystem.ActiveSpringsA(i1).VoidRatio(ActiveIndexes) = FR
                    SupportSystem.ActiveSpringsA(i1).Cohesion(ActiveIndexes) = Coeff_c

                    SupportSystem.ActiveSpringsB(i1).VoidRatio(ActiveIndexes) = FR
                    SupportSystem.ActiveSpringsB(i1).Cohesion(ActiveIndexes) = Coeff_c
                    SupportSystem.ActiveSpringsB(i1).Bond(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).BondConcreteWalls
                    SupportSystem.ActiveSpringsA(i1).Bond(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).BondConcreteWalls
                    SupportSystem.ActiveSpringsA(i1).FrictionAngle(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UnitWeightTotal / Bo
                    SupportSystem.ActiveSpringsA(i1).UnitWeight(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UnitWeightDry / Bo
                    ' e50 is divided by a resource value, and kReese is divided by Bo and scaled
                    ' by n2.
                    SupportSystem.ActiveSpringsA(i1).e50(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                    SupportSystem.ActiveSpringsA(i1).Stiffness(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).kReese / Bo * n2

                    SupportSystem.ActiveSpringsA(i1).OCR(0) = BoringSPT.Layers(NSoil).OCR
                    SupportSystem.ActiveSpringsA(i1).Ko(ActiveIndexes) = BoringSPT.Layers(NSoil).Ko

                    If c1 Then
                        ' ComputeSuAtRankine is local and is never reset. Once mode 1 or mode 2
                        ' sets it on a node, every later node in this loop is also adjusted
                        ' against the Su profiles with that node's elevation.
                        If ComputeSuAtRankine Then Call UnitConversions.AdjustForSoilSpringSuProfiles(SupportSystem.ActiveSpringsA(i1), SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex), BoringSPT.Layers(NSoil).SoilTypeIndex, ActiveIndexes, BoringSPT, designSection, SupportSystem.RES.EL(i1), SuProfiles, F_Su)
                    End If

                    SupportSystem.ActiveSpringsB(i1).SoilIndex(ActiveIndexes) = BoringSPT.Layers(NSoil).SoilTypeIndex

                    ' These assignments give B the whole FrictionAngle, UnitWeight, e50, Stiffness
                    ' and Ko members of A, not just this stage's entry.
                    SupportSystem.ActiveSpringsB(i1).FrictionAngle = SupportSystem.ActiveSpringsA(i1).FrictionAngle
                    SupportSystem.ActiveSpringsB(i1).UnitWeight = SupportSystem.ActiveSpringsA(i1).UnitWeight
                    SupportSystem.ActiveSpringsB(i1).e50 = SupportSystem.ActiveSpringsA(i1).e50
                    SupportSystem.ActiveSpringsB(i1).Stiffness = SupportSystem.ActiveSpringsA(i1).Stiffness
                    SupportSystem.ActiveSpringsB(i1).OCR(0) = BoringSPT.Layers(NSoil).OCR
                    SupportSystem.ActiveSpringsB(i1).Ko = SupportSystem.ActiveSpringsA(i1).Ko

                    ' PressureAu and PressureAv both take the Poisson ratio here. The multi-layer
                    ' branch writes only PressureAv.
                    SupportSystem.PressureAu(i1) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).PoissonRatio
                    SupportSystem.PressureAv(i1) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).PoissonRatio

                    SupportSystem.ActiveSpringsA(i1).Depth = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).InterfaceFriction
                    SupportSystem.ActiveSpringsB(i1).Depth = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).InterfaceFriction

                    SupportSystem.ActiveSpringsA(i1).Kx(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).ShearStiffnessZ
                    SupportSystem.ActiveSpringsB(i1).Kx(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).ShearStiffnessZ

                Next
            Catch ex As Exception
                ' A failure shows the exception text in a message box and ends the node loop.
                ' Nodes after the failing one keep their earlier values.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(904)))
            End Try
        ElseIf n > 1 Then
            ' Multi-layer B pass: NSoil starts at layer 1 and moves down the layer list as the
            ' node elevations fall.
            NSoil = 1
            For i1 = 0 To SupportSystem.NodeCount
                ' NSoil can advance by at most one layer per node. This relies on node elevations
                ' falling as the index rises, and on no layer being skipped between two
                ' consecutive nodes.
                If Not NSoil + 1 > n Then

                    If SupportSystem.RES.EL(i1) < BoringSPT.Layers(NSoil).EL And SupportSystem.RES.EL(i1) > BoringSPT.Layers(NSoil + 1).EL Then
                        NSoil = NSoil
                    End If

                    ' B moves to the next layer when the node is at or below that layer's EL. With
                    ' layer 2 at EL -5, a node at EL -5 gets layer 2 here.
                    If SupportSystem.RES.EL(i1) <= BoringSPT.Layers(NSoil + 1).EL Then
                        NSoil = NSoil + 1
                    End If
                End If

                ' Clamps NSoil to the last layer, so the index never goes past Nlayers.
                NSoil = Math.Min(NSoil, n)

                ' In the B pass IsDrained is written only for type 1 soils. Other types keep their
                ' earlier value.
                If SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).SoilType = 1 Then
                    SupportSystem.ActiveSpringsB(i1).IsDrained(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).IsUndrained
                End If

                SupportSystem.ActiveSpringsB(i1).SoilIndex(ActiveIndexes) = BoringSPT.Layers(NSoil).SoilTypeIndex
                ' LayerIds records the 1-based layer number for this node and stage.
                SupportSystem.ActiveSpringsB(i1).LayerIds(ActiveIndexes) = NSoil

                Dim F_Su As Double = 1
                Dim F_C As Double = 1
                Dim F_Fr As Double = 1

                Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).Cohesion / Bo

                If ActiveBorings(ActiveIndexes).SoilCode_Use And SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UseInVariation And ActiveBorings(ActiveIndexes).UseMultipleCodes = False Then
                    F_Su = SoilCodeDefaults.Columns(ActiveBorings(ActiveIndexes).SoilCode_Index).Cases(ActiveBorings(ActiveIndexes).SoilCode_Case).F_Su
                    F_C = SoilCodeDefaults.Columns(ActiveBorings(ActiveIndexes).SoilCode_Index).Cases(ActiveBorings(ActiveIndexes).SoilCode_Case).F_C
                    F_Fr = SoilCodeDefaults.Columns(ActiveBorings(ActiveIndexes).SoilCode_Index).Cases(ActiveBorings(ActiveIndexes).SoilCode_Case).F_Fr

                    FR = Math.Atan(Math.Tan(StructuralSoilGroup(BoringSPT.Layers(NSoil).SoilTypeIndex).FrictionAngle * NumericsDefinitions.rad / NumericsDefinitions._180) / F_Fr)
                ElseIf SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UseInVariation And ActiveBorings(ActiveIndexes).UseMultipleCodes Then
                    F_Su = CorrelationSet.Cases(0).F_Su
                    F_C = CorrelationSet.Cases(0).F_C
                    F_Fr = CorrelationSet.Cases(0).F_Fr

                    FR = Math.Atan(Math.Tan(StructuralSoilGroup(BoringSPT.Layers(NSoil).SoilTypeIndex).FrictionAngle * NumericsDefinitions.rad / NumericsDefinitions._180) / F_Fr)
                Else
                    FR = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).FrictionAngle * NumericsDefinitions.rad / NumericsDefinitions._180
                    Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).Cohesion / Bo
                End If


                If SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).SoilType = 1 Then 'Undrained Clay
                    SupportSystem.ActiveSpringsB(i1).SoilType(ActiveIndexes) = 1

                    Select Case ActiveBorings(ActiveIndexes).UndrainedAnalysis

                        Case 0 'Drained
                            Coeff_c = Coeff_c / F_C
                        Case 1
                            FR = NumericsDefinitions.PIO4
                            Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UndrainedShearStrength / (F_Su * Bo)
                            ' ComputeSuAtRankine_B belongs to the B pass and, once set, stays set
                            ' for the rest of that pass. Later nodes in other layers are then
                            ' adjusted too.
                            ComputeSuAtRankine_B = True

                        Case 2
                            If SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).IsUndrained Then
                                Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UndrainedShearStrength / (F_Su * Bo)
                                FR = NumericsDefinitions.PIO4
                                ComputeSuAtRankine_B = True
                            End If
                        Case 3
                            FR = Math.Atan(Math.Tan(StructuralSoilGroup(BoringSPT.Layers(NSoil).SoilTypeIndex).FRu * NumericsDefinitions.rad / NumericsDefinitions._180) / F_Su)
                            Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UndrainedShearStrength / (F_Su * Bo)
                    End Select
                Else
                    Coeff_c = Coeff_c / F_C
                End If

                If SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).SoilType = 16 AndAlso SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).RockStrengthModel > 0 Then
                    RockShearModels.ShearStrength.SetFrictionAndCohesion(SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex), SupportSystem.AtRestV(i1, ActiveIndexes), F_Su, FR, Coeff_c)
                End If

                SupportSystem.ActiveSpringsB(i1).VoidRatio(ActiveIndexes) = FR
                SupportSystem.ActiveSpringsB(i1).Cohesion(ActiveIndexes) = Coeff_c
                SupportSystem.ActiveSpringsB(i1).Bond(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).BondConcreteWalls
                SupportSystem.ActiveSpringsB(i1).SoilIndex(ActiveIndexes) = BoringSPT.Layers(NSoil).SoilTypeIndex

                SupportSystem.ActiveSpringsB(i1).FrictionAngle(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UnitWeightTotal / Bo
                SupportSystem.ActiveSpringsB(i1).UnitWeight(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UnitWeightDry / Bo
                SupportSystem.ActiveSpringsB(i1).e50(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                SupportSystem.ActiveSpringsB(i1).Stiffness(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).kReese / Bo * n2

                SupportSystem.ActiveSpringsB(i1).OCR(0) = BoringSPT.Layers(NSoil).OCR
                SupportSystem.ActiveSpringsB(i1).Ko(ActiveIndexes) = BoringSPT.Layers(NSoil).Ko

                SupportSystem.ActiveSpringsB(i1).Depth = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).InterfaceFriction
                SupportSystem.ActiveSpringsB(i1).Kx(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).ShearStiffnessZ

                ' Only PressureAv is written in the multi-layer case. PressureAu keeps whatever
                ' value it had.
                SupportSystem.PressureAv(i1) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).PoissonRatio

                If c1 Then
                    If ComputeSuAtRankine_B Then Call UnitConversions.AdjustForSoilSpringSuProfiles(SupportSystem.ActiveSpringsB(i1), SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex), BoringSPT.Layers(NSoil).SoilTypeIndex, ActiveIndexes, BoringSPT, designSection, SupportSystem.RES.EL(i1), SuProfiles, F_Su)
                End If
            Next

            ' The A pass walks the same nodes again from layer 1. Its boundary test is strict,
            ' unlike the B pass.
            NSoil = 1
            For i1 = 0 To SupportSystem.NodeCount
                If Not NSoil + 1 > n Then

                    If SupportSystem.RES.EL(i1) < BoringSPT.Layers(NSoil).EL And (Not SupportSystem.RES.EL(i1) >= BoringSPT.Layers(NSoil + 1).EL) = False Then
                        NSoil = NSoil
                    End If

                    ' A moves on only when the node is strictly below the next layer's EL. With
                    ' layer 2 at EL -5, a node at EL -5 stays in layer 1, while B put it in layer
                    ' 2.
                    If SupportSystem.RES.EL(i1) < BoringSPT.Layers(NSoil + 1).EL Then
                        NSoil = NSoil + 1
                    End If
                End If

                NSoil = Math.Min(NSoil, n)

                SupportSystem.ActiveSpringsA(i1).SoilIndex(ActiveIndexes) = BoringSPT.Layers(NSoil).SoilTypeIndex
                SupportSystem.ActiveSpringsA(i1).LayerIds(ActiveIndexes) = NSoil

                ' The A pass writes IsDrained for every soil: False unless the soil is type 1, in
                ' which case it takes the layer's IsUndrained value.
                If Not SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).SoilType = 1 Then
                    SupportSystem.ActiveSpringsA(i1).IsDrained(ActiveIndexes) = False
                Else
                    SupportSystem.ActiveSpringsA(i1).IsDrained(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).IsUndrained
                End If

                Dim F_Su As Double = 1
                Dim F_C As Double = 1
                Dim F_Fr As Double = 1

                Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).Cohesion / Bo

                If ActiveBorings(ActiveIndexes).SoilCode_Use And SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UseInVariation And ActiveBorings(ActiveIndexes).UseMultipleCodes = False Then
                    F_Su = SoilCodeDefaults.Columns(ActiveBorings(ActiveIndexes).SoilCode_Index).Cases(ActiveBorings(ActiveIndexes).SoilCode_Case).F_Su
                    F_C = SoilCodeDefaults.Columns(ActiveBorings(ActiveIndexes).SoilCode_Index).Cases(ActiveBorings(ActiveIndexes).SoilCode_Case).F_C
                    F_Fr = SoilCodeDefaults.Columns(ActiveBorings(ActiveIndexes).SoilCode_Index).Cases(ActiveBorings(ActiveIndexes).SoilCode_Case).F_Fr

                    FR = Math.Atan(Math.Tan(StructuralSoilGroup(BoringSPT.Layers(NSoil).SoilTypeIndex).FrictionAngle * NumericsDefinitions.rad / NumericsDefinitions._180) / F_Fr)
                ElseIf SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UseInVariation And ActiveBorings(ActiveIndexes).UseMultipleCodes Then
                    F_Su = CorrelationSet.Cases(0).F_Su
                    F_C = CorrelationSet.Cases(0).F_C
                    F_Fr = CorrelationSet.Cases(0).F_Fr

                    FR = Math.Atan(Math.Tan(StructuralSoilGroup(BoringSPT.Layers(NSoil).SoilTypeIndex).FrictionAngle * NumericsDefinitions.rad / NumericsDefinitions._180) / F_Fr)
                Else
                    FR = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).FrictionAngle * NumericsDefinitions.rad / NumericsDefinitions._180
                    Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).Cohesion / Bo
                End If


                If SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).SoilType = 1 Then 'Undrained Clay
                    SupportSystem.ActiveSpringsA(i1).SoilType(ActiveIndexes) = 1

                    Select Case ActiveBorings(ActiveIndexes).UndrainedAnalysis

                        Case 0 'Drained
                            Coeff_c = Coeff_c / F_C
                        Case 1
                            FR = NumericsDefinitions.PIO4
                            Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UndrainedShearStrength / (Bo * F_Su)
                            ' ComputeSuAtRankine_A is separate from the B flag, so the B pass's
                            ' result doesn't enable adjustment of A springs.
                            ComputeSuAtRankine_A = True

                        Case 2
                            If SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).IsUndrained Then
                                Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UndrainedShearStrength / (Bo * F_Su)
                                FR = NumericsDefinitions.PIO4
                                ComputeSuAtRankine_A = True
                            End If
                        Case 3
                            FR = Math.Atan(Math.Tan(StructuralSoilGroup(BoringSPT.Layers(NSoil).SoilTypeIndex).FRu * NumericsDefinitions.rad / NumericsDefinitions._180) / F_Su)
                            Coeff_c = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UndrainedShearStrength / (F_Su * Bo)
                    End Select

                Else
                    Coeff_c = Coeff_c / F_C
                End If

                ' The rock strength step runs after the clay modes. For a rock layer it receives
                ' the FR and Coeff_c already set by the factor branches.
                If SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).SoilType = 16 AndAlso SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).RockStrengthModel > 0 Then
                    RockShearModels.ShearStrength.SetFrictionAndCohesion(SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex), SupportSystem.AtRestV(i1, ActiveIndexes), F_Su, FR, Coeff_c)
                End If
                SupportSystem.ActiveSpringsA(i1).VoidRatio(ActiveIndexes) = FR
                SupportSystem.ActiveSpringsA(i1).Cohesion(ActiveIndexes) = Coeff_c

                SupportSystem.ActiveSpringsA(i1).Bond(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).BondConcreteWalls
                SupportSystem.ActiveSpringsA(i1).SoilIndex(ActiveIndexes) = BoringSPT.Layers(NSoil).SoilTypeIndex

                SupportSystem.ActiveSpringsA(i1).FrictionAngle(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UnitWeightTotal / Bo
                SupportSystem.ActiveSpringsA(i1).UnitWeight(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).UnitWeightDry / Bo
                SupportSystem.ActiveSpringsA(i1).e50(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                SupportSystem.ActiveSpringsA(i1).Stiffness(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).kReese / Bo * n2

                SupportSystem.ActiveSpringsA(i1).OCR(0) = BoringSPT.Layers(NSoil).OCR
                SupportSystem.ActiveSpringsA(i1).Ko(ActiveIndexes) = BoringSPT.Layers(NSoil).Ko

                SupportSystem.ActiveSpringsA(i1).Depth = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).InterfaceFriction
                SupportSystem.ActiveSpringsA(i1).Kx(ActiveIndexes) = SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex).ShearStiffnessZ

                If c1 Then
                    ' A springs are adjusted only when Su profile tags exist and this pass has
                    ' raised its own flag. The call receives the node's elevation and the layer
                    ' factor F_Su.
                    If ComputeSuAtRankine_A Then Call UnitConversions.AdjustForSoilSpringSuProfiles(SupportSystem.ActiveSpringsA(i1), SoilProperties(BoringSPT.Layers(NSoil).SoilTypeIndex), BoringSPT.Layers(NSoil).SoilTypeIndex, ActiveIndexes, BoringSPT, designSection, SupportSystem.RES.EL(i1), SuProfiles, F_Su)
                End If
            Next
        End If

    End Sub

End Module
