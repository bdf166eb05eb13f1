Partial Module SoilReinforcement
    Partial Public Class Support

        ''' <summary>
        ''' Computes geotechnical pullout for one stage. Each node from SetSoilReinfElements gets a
        ''' unit resistance, stored in Displacements. These are accumulated from the far end toward
        ''' the head in YValues, and the accumulation is read at MaxDepth from the head. The results
        ''' are stored in PultGEO, PallGEO (= PultGEO / fsGeo) and FS_GEO for this stage, and
        ''' step-by-step report lines are added to calc.
        ''' </summary>
        Public Sub SetSoilReinfSkinFrictionsAtEachNode(ByRef stage As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByRef useEquivalentBoring As Boolean, ByRef isNail As Boolean, ByRef project As CountryLookup.ProjectModel, ByRef arrays As AnchorModule.StageArrays, ByRef calc As FormulaFormatting.FractionBuilder, ByRef wallNumber As Integer)
            Dim lastNode As Integer
            Dim node As Integer
            Dim unitWeight As Double
            Dim soil As EarthPressure.SoilLayer2
            Dim fsGeo As Double
            Dim unitRatio As Double
            Dim pullout As Double
            Dim reductionFactor As Double
            Dim shapeFactor As Double
            Dim porePressure As Double
            Dim surfaceY As Double
            Dim segmentLength As Double
            Dim surchargeStress As Double
            Dim distance As Double
            Dim lastControlPoint As Integer
            Dim previousDistance As Double
            Dim waterElevation As Double
            Dim waterIndex As Integer
            Dim wallX As Double
            fsGeo = BinaryResources.GetDouble(9)
            If design.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                unitRatio = BinaryResources.GetDouble(9) / design.ProjectInfo.w
                unitWeight = BinaryResources.GetDouble(235)
            Else
                unitRatio = BinaryResources.GetDouble(9) / design.ProjectInfo.w
                unitWeight = design.ProjectInfo.w
                If design.ProjectInfo.UnitSystem = BinaryResources.GetInt(16) Then unitWeight = unitWeight * BinaryResources.GetDouble(236)
            End If
            lastControlPoint = design.ControlPoints.Count - BinaryResources.GetInt(0)
            ' lastNode is the highest node index created by SetSoilReinfElements, so arrays must
            ' already be discretized before this runs.
            lastNode = arrays.XValues.GetUpperBound(BinaryResources.GetInt(1))
            design.GetNumberOfStages()
            ' The head node and the free-length-end node get zero unit resistance. The
            ' accumulation below then gains nothing across the free length, and only the fixed
            ' length contributes to pullout.
            arrays.Displacements(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            arrays.Displacements(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)
            ' When an equivalent boring is requested, it is generated at the X of the free-length
            ' end before any per-node soil lookup uses it.
            If useEquivalentBoring = True Then
                design.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stage, arrays.XValues(BinaryResources.GetInt(0)), design, boring, soils, project)
            End If
            ' fsGeo is set in order of precedence, and the last rule that applies wins. The
            ' stage's load setting comes first. The per-stage SoilReinfStageParam replaces it when
            ' Mode exceeds a resource value. F_Qskin from the soil code replaces that when
            ' SoilCode_Use is set. For nails, the F_QskinNails factor of the selected
            ' SoilCodeDefaults column replaces it, or F_QskinNailsTests when a custom soil code is
            ' used.
            fsGeo = design.Walls(wallNumber).Stages(stage).LoadSettings.GeosyntheticFactorOfSafety
            If design.Walls(wallNumber).Stages(stage).LoadSettings.Mode > BinaryResources.GetInt(1) Then
                fsGeo = SoilReinfStageParam(stage).GeosyntheticFactorOfSafety
            End If
            If design.Walls(wallNumber).Stages(stage).SoilCode_Use = True Then
                fsGeo = soilCode.Cases(BinaryResources.GetInt(1)).F_Qskin
                If design.Supports(BinaryResources.GetInt(1)).UseCustomSoilCode = True Then
                    fsGeo = soilCode.Cases(BinaryResources.GetInt(1)).F_Qskin
                End If
                If isNail = True Then
                    fsGeo = SoilCodeDefaults.Columns(design.Supports(BinaryResources.GetInt(1)).SoilCode_Index).Cases(design.Supports(BinaryResources.GetInt(1)).SoilCode_Case).F_QskinNails
                    If design.Supports(BinaryResources.GetInt(1)).UseCustomSoilCode = True Then
                        fsGeo = SoilCodeDefaults.Columns(design.Supports(BinaryResources.GetInt(1)).SoilCode_Index).Cases(design.Supports(BinaryResources.GetInt(1)).SoilCode_Case).F_QskinNailsTests
                    End If
                End If
            End If
            Dim effectiveWidth As Double
            ' The effective width comes from Return_b_Geo. Zero falls back to Spacing and the
            ' result is then capped at Spacing. For example, with Spacing 1.5, 0 becomes 1.5 and
            ' 2.0 becomes 1.5.
            effectiveWidth = Return_b_Geo(design, project)
            If effectiveWidth = BinaryResources.GetDouble(8) Then effectiveWidth = Spacing
            effectiveWidth = Math.Min(effectiveWidth, Spacing)
            ' Only three Type values set the shape and reduction factors. For any other Type both
            ' stay at the Double default of 0, which makes every node's unit resistance zero.
            Select Case Type
                Case BinaryResources.GetInt(19)
                    shapeFactor = BinaryResources.GetDouble(9)
                    reductionFactor = BinaryResources.GetDouble(11)
                Case BinaryResources.GetInt(19) + 1
                    shapeFactor = BinaryResources.GetDouble(155)
                    reductionFactor = BinaryResources.GetDouble(11)
                Case BinaryResources.GetInt(19) + 2
                    shapeFactor = BinaryResources.GetDouble(111)
                    reductionFactor = BinaryResources.GetDouble(11)
            End Select
            wallX = design.Walls(BinaryResources.GetInt(1)).MyWall.X
            ' The wall's surcharge routine runs before the node loop, whose resistance formula
            ' reads arrays.QLimitY and arrays.Stiffness.
            Call SetSoilReinforcementSurchargeVal(arrays, stage, design.Walls(WallIndex).Stages(stage), design.Walls(WallIndex).MyWall, design, project, BinaryResources.GetDouble(9), design.Walls(WallIndex).Settings, WallIndex, design.Walls(WallIndex).Stages(stage).WaterData, soils, soilCode, BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(9), CBool(BinaryResources.GetInt(0)), design.Walls(WallIndex).Stages(stage).DR_Side, CBool(BinaryResources.GetInt(0)))
            ' When the width ratio b/Spacing exceeds a resource threshold, the reduction factor is
            ' replaced by a resource value and the change is recorded in calc.
            If (effectiveWidth / Spacing > BinaryResources.GetDouble(58)) Then
                reductionFactor = BinaryResources.GetDouble(9)
                calc.Add_SimpleEqual(TextDecoder.Decode("", 63256), TextDecoder.Decode("", 61401), TextDecoder.Decode("", 58715), TextDecoder.Decode("", 61482))
            End If
            ' The loop covers the fixed-length nodes, from the first one to lastNode. At each node
            ' it looks up water, pore pressure, soil and ground-surface height from the node's X
            ' and vertical coordinate.
            For node = BinaryResources.GetInt(3) To lastNode Step BinaryResources.GetInt(0)
                waterElevation = FlowBoundaryHelpers.Water_EL(stage, arrays.XValues(node), design, waterIndex, design.Walls(BinaryResources.GetInt(1)).Stages(stage))
                porePressure = FlowBoundaryHelpers.Water_UatXYZ(stage, design, arrays.XValues(node), arrays.Widths(node), BinaryResources.GetDouble(8), design.ProjectInfo)
                soil = UnitConversions.SoilAt_XYZ_DS(stage, arrays.XValues(node), arrays.Widths(node), design, boring, soils, soilCode, CBool(BinaryResources.GetInt(0)), useEquivalentBoring, isNail, CBool(BinaryResources.GetInt(0)), project.Slabs, project, BinaryResources.GetDouble(8))
                surfaceY = SurfaceCalculations.Y_SurfaceGeneral(stage, arrays.XValues(node), design, project)
                ' In this routine Elevations holds the soil cohesion at each node, not a height.
                ' An undrained strength of zero is replaced by a resource default.
                arrays.Friction(node) = soil.FrictionAngle
                arrays.Elevations(node) = soil.Cohesion
                arrays.UndrainedStrength(node) = soil.Cu
                If arrays.UndrainedStrength(node) = BinaryResources.GetDouble(8) Then arrays.UndrainedStrength(node) = BinaryResources.GetDouble(15)

                ' Only the first and last loop nodes write detailed steps to calc through the
                ' WithCalc overloads. Other nodes use Fstar_Calc with the same inputs. Steel
                ' elements pass the strip, depth, friction angle, surface Y and Cu, while other
                ' types pass only the friction angle.
                If node = BinaryResources.GetInt(3) Or node = lastNode Then
                    calc.Add_SimpleText(TextDecoder.Decode("", 60138) & Math.Round(arrays.XValues(node), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61787) & Math.Round(arrays.Widths(node), BinaryResources.GetInt(2)))
                    If Type = BinaryResources.GetInt(19) Then
                        arrays.FStarValues(node) = AnchorModule.SoilReinforcement.Fstar_CalcWithCalc(project.SteelStrips(Index), arrays.Widths(node), arrays.Friction(node), surfaceY, arrays.UndrainedStrength(node), CBool(BinaryResources.GetInt(0)), calc)
                    Else
                        arrays.FStarValues(node) = AnchorModule.SoilReinforcement.Fstar_CalcWithCalc(arrays.Friction(node), CBool(BinaryResources.GetInt(0)), calc)
                    End If
                Else
                    If Type = BinaryResources.GetInt(19) Then
                        arrays.FStarValues(node) = AnchorModule.SoilReinforcement.Fstar_Calc(project.SteelStrips(Index), arrays.Widths(node), arrays.Friction(node), surfaceY, arrays.UndrainedStrength(node), CBool(BinaryResources.GetInt(0)))
                    Else
                        arrays.FStarValues(node) = AnchorModule.SoilReinforcement.Fstar_Calc(arrays.Friction(node), CBool(BinaryResources.GetInt(0)))
                    End If
                End If
                ' SigmaV at the node comes from SurfaceCalculations.SVE, using the node
                ' coordinates and the pore pressure found above.
                arrays.SigmaV(node) = SurfaceCalculations.SVE(project.Slabs, stage, arrays.XValues(node), arrays.Widths(node), porePressure, BinaryResources.GetDouble(8), boring, CBool(BinaryResources.GetInt(1)), design.ProjectInfo.UnitSystem, soils, design, CBool(BinaryResources.GetInt(1)), useEquivalentBoring, soilCode, CBool(BinaryResources.GetInt(0)), project)

                ' Segment length here is the horizontal distance to the previous node only. The
                ' surcharge spreads QLimitY over that length and the spacing, scaled by b. For
                ' example, QLimitY 10, b 0.1, segment 0.5 and Spacing 1 give 2. A zero-length
                ' segment leaves the surcharge at 0, avoiding a division by zero.
                segmentLength = Math.Abs(arrays.XValues(node) - arrays.XValues(node - BinaryResources.GetInt(0)))
                surchargeStress = BinaryResources.GetDouble(8)
                If segmentLength > BinaryResources.GetDouble(8) Then
                    surchargeStress = arrays.QLimitY(node) * effectiveWidth / (segmentLength * Spacing)
                End If
                ' Unit resistance = F* × reduction × shape × (SigmaV + Stiffness + surcharge). It
                ' is stored in Displacements, which the accumulation loop below reads.
                arrays.Displacements(node) = arrays.FStarValues(node) * reductionFactor * shapeFactor * (arrays.SigmaV(node) + arrays.Stiffness(node) + surchargeStress)
                If node = BinaryResources.GetInt(3) Or node = lastNode Then
                    calc.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58542), Math.Round(shapeFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63444))
                    calc.Add_SimpleEqual(TextDecoder.Decode("", 59183), TextDecoder.Decode("", 61401), Math.Round(reductionFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61549))
                    calc.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57913), Math.Round(arrays.SigmaV(node), design.ProjectInfo.ai + BinaryResources.GetInt(3)), design.ProjectInfo.c)
                    calc.Add_SimpleEqual(TextDecoder.Decode("", 60273), TextDecoder.Decode("", 59948), Math.Round(arrays.Stiffness(node), design.ProjectInfo.ai + BinaryResources.GetInt(3)), design.ProjectInfo.c & TextDecoder.Decode("", 63445))
                    calc.Add_SimpleEqual(TextDecoder.Decode("", 60273), TextDecoder.Decode("", 60179), Math.Round(surchargeStress, design.ProjectInfo.ai + BinaryResources.GetInt(3)), design.ProjectInfo.c & TextDecoder.Decode("", 61163))
                    calc.Add_FiveParameterAdd(TextDecoder.Decode("", 60273), TextDecoder.Decode("", 58354), TextDecoder.Decode("", 61055), TextDecoder.Decode("", 59200), "", "", TextDecoder.Decode("", 62543), TextDecoder.Decode("", 61441), "", TextDecoder.Decode("", 62918), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57913), "", TextDecoder.Decode("", 59077), TextDecoder.Decode("", 60273), TextDecoder.Decode("", 59948), "", TextDecoder.Decode("", 59077), TextDecoder.Decode("", 59472), "", "", Math.Round(arrays.Displacements(node), design.ProjectInfo.ai + BinaryResources.GetInt(3)), design.ProjectInfo.c & TextDecoder.Decode("", 61710))
                End If
                If soil.PL < BinaryResources.GetDouble(8) Then soil.PL = BinaryResources.GetDouble(8)
            Next node

            ' The accumulation starts at zero at the far end. Each step adds the segment's true
            ' length (from X and vertical differences) times the two end resistances, times b,
            ' divided by a resource double. Each YValues entry therefore holds the resistance from
            ' that node out to the far end.
            arrays.YValues(lastNode) = BinaryResources.GetDouble(8)
            distance = BinaryResources.GetDouble(8)
            For node = lastNode - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                segmentLength = Math.Sqrt((arrays.XValues(node) - arrays.XValues(node + BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11) + (arrays.Widths(node) - arrays.Widths(node + BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11))
                arrays.YValues(node) = arrays.YValues(node + BinaryResources.GetInt(0)) + segmentLength * (arrays.Displacements(node + BinaryResources.GetInt(0)) + arrays.Displacements(node)) * effectiveWidth / BinaryResources.GetDouble(11)
            Next node
            calc.Add_SimpleText(TextDecoder.Decode("", 60944))
            calc.Add_SimpleEqual(TextDecoder.Decode("", 59838), TextDecoder.Decode("", 57965), Math.Round(effectiveWidth, BinaryResources.GetInt(2)), design.ProjectInfo.pan & TextDecoder.Decode("", 60295))

            pullout = BinaryResources.GetDouble(8)
            previousDistance = BinaryResources.GetDouble(8)
            calc.Add_SimpleEqual(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 59310), Math.Round(arrays.MaxDepth, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62130))
            calc.Add_SimpleEqual(TextDecoder.Decode("", 60179), TextDecoder.Decode("", 60697), Math.Round(Lfix + Lfix - arrays.MaxDepth, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59803))
            ' The scan runs from the far end toward the head, measuring each node's distance from
            ' the head node. The first node within MaxDepth gives the pullout, interpolated at
            ' MaxDepth between that node and the last node passed. If no node lies within
            ' MaxDepth, pullout stays 0.
            For node = lastNode - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                distance = Math.Sqrt((arrays.XValues(node) - arrays.XValues(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (arrays.Widths(node) - arrays.Widths(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
                If distance <= arrays.MaxDepth Then
                    pullout = GeometryHelpers.Find_VALinBetweenX(arrays.MaxDepth, distance, arrays.YValues(node), previousDistance, arrays.YValues(node + BinaryResources.GetInt(0)))
                    calc.Add_TwoParameterMultiply(TextDecoder.Decode("", 60041), TextDecoder.Decode("", 63481), TextDecoder.Decode("", 60273), TextDecoder.Decode("", 61939), TextDecoder.Decode("", 60179), TextDecoder.Decode("", 60697), Math.Round(pullout, design.ProjectInfo.ai), design.ProjectInfo.b & TextDecoder.Decode("", 62576))
                    Exit For
                Else
                    previousDistance = distance
                End If
            Next node
            ' The per-stage results are indexed by stage. An fsGeo of 0 would make PallGEO
            ' Infinity or NaN, because this is floating-point division.
            PultGEO(stage) = pullout
            PallGEO(stage) = PultGEO(stage) / fsGeo
            FS_GEO(stage) = fsGeo
            calc.Add_SimpleEqual(TextDecoder.Decode("", 60041), TextDecoder.Decode("", 63481), Math.Round(pullout, design.ProjectInfo.ai), design.ProjectInfo.b & TextDecoder.Decode("", 58420))
            calc.Add_SimpleEqual(TextDecoder.Decode("", 62169), TextDecoder.Decode("", 57965), Math.Round(fsGeo, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63013))

            calc.Add_FractionSimple(TextDecoder.Decode("", 60041), TextDecoder.Decode("", 61111), "", TextDecoder.Decode("", 60041), TextDecoder.Decode("", 61207), "", "", TextDecoder.Decode("", 62169), TextDecoder.Decode("", 57965), "", "", Math.Round(PallGEO(stage), design.ProjectInfo.ai), design.ProjectInfo.b & TextDecoder.Decode("", 57520))
        End Sub

        ''' <summary>
        ''' Returns the effective width by Type. For the type range, a non-continuous element uses
        ''' Min(AnchorLimit, Spacing), for example AnchorLimit 0.8 and Spacing 1.2 give 0.8, while 0
        ''' falls back to 1.2. A continuous element uses Spacing. A steel element uses Width ×
        ''' ProjectInfo.x, capped at Spacing, with 0 falling back to Spacing. Any other Type returns
        ''' the Double default 0, which callers replace with Spacing.
        ''' </summary>
        Public Function Return_b_Geo(ByRef design As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel) As Double
            Select Case Type
                Case BinaryResources.GetInt(0) To BinaryResources.GetInt(0) + BinaryResources.GetInt(0)
                    If IsContinuous = False Then
                        Return_b_Geo = Math.Min(AnchorLimit, Spacing)
                        If Return_b_Geo = BinaryResources.GetDouble(8) Then Return_b_Geo = Spacing
                    Else
                        Return_b_Geo = Spacing
                    End If
                Case BinaryResources.GetInt(19)
                    Return_b_Geo = project.SteelStrips(Index).Width * design.ProjectInfo.x
                    Return_b_Geo = Math.Min(Return_b_Geo, Spacing)
                    If Return_b_Geo = BinaryResources.GetDouble(8) Then Return_b_Geo = Spacing
            End Select
        End Function
    End Class
End Module
