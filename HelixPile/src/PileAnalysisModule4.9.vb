Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Helical piles take the helical path and then return, so the non-helical path never runs
        ''' for them. Only the non-helical path receives the project model.
        ''' </summary>
        Public Sub SetAxialStructuralCapacity(ByRef section As SummaryTableBuilder.DesignSection, ByRef pile As MOD_Helical.Helical_Pile, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef stage As Integer, ByRef anchors As MOD_Helical.Helical_Anchor(), ByRef report As FormulaFormatting.FractionBuilder, ByRef results As MOD_HelicalPileResults.HelicalPileResults, ByRef project As CountryLookup.ProjectModel)
            If pile.IsHelical() Then
                SetAxialStructuralCapacity_Helical(section, pile, settings, stage, anchors, report, results)
                Return
            End If
            SetAxialStructuralCapacity_NH(section, stage, report, settings, pile, results, project)
        End Sub

        ''' <summary>
        ''' Fills PultSTR, PallSTR and their tension twins for one stage. Each capacity is computed
        ''' twice: once with the load-sign direction and once with a fixed direction of -1. Only the
        ''' allowable values take one of two routes: one based on the selected standard, and one
        ''' based on a factor.
        ''' </summary>
        Public Sub SetAxialStructuralCapacity_NH(ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef report As FormulaFormatting.FractionBuilder, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pile As MOD_Helical.Helical_Pile, ByRef results As MOD_HelicalPileResults.HelicalPileResults, ByRef project As CountryLookup.ProjectModel)
            ' The direction starts at a stored value and is switched to -1 only when the stage's
            ' Fx is below a stored threshold. The tension calls below hard-code -1 instead of
            ' using this variable.
            Dim direction As Integer = BinaryResources.GetInt(0)
            If results.Fx(stage) < BinaryResources.GetDouble(8) Then
                direction = -1
            End If
            ' The ultimate capacity uses the support steel code held in MySupportSteelCodeULT and
            ' a timber code at a fixed stored index. The allowable route further down uses
            ' SteelCodeIndex and ConcCodeUlt instead.
            results.PultSTR(stage) = AxialCapacityWithPileSTRcode_NH_ULT(pile, direction, SlabDesign.MaterialCodes(section.ConcCodeIndex), SteelCodes.CodeRecords(section.MySupportSteelCodeULT), section.ProjectInfo, TimberDesignModule.TimberDesignCodes(BinaryResources.GetInt(0)), project)
            results.PultSTRtension(stage) = AxialCapacityWithPileSTRcode_NH_ULT(pile, -1, SlabDesign.MaterialCodes(section.ConcCodeIndex), SteelCodes.CodeRecords(section.MySupportSteelCodeULT), section.ProjectInfo, TimberDesignModule.TimberDesignCodes(BinaryResources.GetInt(0)), project)

            ' Adds report text only; no capacity value depends on this setting here.
            If settings.UseMobAxialForSTRcheckAxial Then
                report.Add_SimpleText(TextDecoder.Decode("", 62833))
                report.Add_SimpleText(TextDecoder.Decode("", 58011))
            End If

            ' When a standard is selected, PallSTR comes from that standard and the Return skips
            ' the factor route entirely. The report equation sits between the two calls, so it
            ' shows only the first, load-direction result.
            If settings.PileSTRcode >= BinaryResources.GetInt(1) Then
                report.Add_SimpleText(TextDecoder.Decode("", 62957) & BuildingCodeTables.Standards(settings.PileSTRcode).CodeName)
                results.PallSTR(stage) = AxialCapacityWithPileSTRcode_NH(pile, stage, direction, BuildingCodeTables.Standards(settings.PileSTRcode), section.ProjectInfo, report, BinaryResources.GetInt(1) <> 0, results, settings, project)
                report.Add_SimpleEqual(TextDecoder.Decode("", 62633), TextDecoder.Decode("", 60333), CStr(Math.Round(results.PallSTR(stage), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), section.ProjectInfo.Material)
                results.PallSTRtension(stage) = AxialCapacityWithPileSTRcode_NH(pile, stage, -1, BuildingCodeTables.Standards(settings.PileSTRcode), section.ProjectInfo, report, BinaryResources.GetInt(1) <> 0, results, settings, project)
                Return
            End If

            Dim factor As Double = BinaryResources.GetDouble(9)
            ' The working factor is the stored numerator divided by the AllSTR setting, so a
            ' larger AllSTR gives a smaller factor.
            factor = BinaryResources.GetDouble(9) / settings.MyTB.AllSTR
            ' Uses the non-short-circuit And, and converts UseWallFS to an integer to compare it
            ' with a stored value. This gives a user tieback factor, inverted like AllSTR above,
            ' for the matching wall-FS state.
            If section.Stages(stage).Use_UserTiebackSTRFS And If(section.Stages(stage).UseWallFS, 1, 0) = BinaryResources.GetInt(1) Then
                factor = BinaryResources.GetDouble(9) / section.Stages(stage).FS_TiebackSTR
                report.Add_SimpleEqual(TextDecoder.Decode("", 60046), TextDecoder.Decode("", 62030), CStr(Math.Round(factor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60852) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 62348) & CStr(Math.Round(section.Stages(stage).FS_TiebackSTR, BinaryResources.GetInt(2))))
            End If
            ' Runs after the tieback branch, so whenever UseWallFS is set, FS_STR_Wall replaces
            ' any factor chosen above. It is used as-is rather than inverted.
            If section.Stages(stage).UseWallFS Then
                factor = section.Stages(stage).FS_STR_Wall
                report.Add_SimpleEqual(TextDecoder.Decode("", 60046), TextDecoder.Decode("", 62030), CStr(Math.Round(factor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62828))
            End If
            ' This value feeds only the report line below; the capacity routines receive factor,
            ' not allowable.
            Dim allowable As Double = settings.MyTB.AllSTR
            ' Both allowable calls get the same factor, so compression and tension differ only
            ' through the direction argument.
            results.PallSTR(stage) = AxialCapacityWithPileSTRcode_NH_DES(pile, direction, SlabDesign.MaterialCodes(section.ConcCodeIndex), SteelCodes.CodeRecords(section.SteelCodeIndex), section.ProjectInfo, TimberDesignModule.TimberDesignCodes(section.ConcCodeUlt), BinaryResources.GetInt(0) <> 0, factor, project)
            report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59981), CStr(Math.Round(allowable, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58557))
            results.PallSTRtension(stage) = AxialCapacityWithPileSTRcode_NH_DES(pile, -1, SlabDesign.MaterialCodes(section.ConcCodeIndex), SteelCodes.CodeRecords(section.SteelCodeIndex), section.ProjectInfo, TimberDesignModule.TimberDesignCodes(section.ConcCodeUlt), BinaryResources.GetInt(0) <> 0, factor, project)
        End Sub

        ''' <summary>
        ''' For helical piles, the structural factor comes from the selected standard's
        ''' ReturnDesignAlpha, using the anchor's Fy and Dp. With no standard, it is AllSTR, or the
        ''' stage's FS_TiebackSTR when the user override is on, used directly as a multiplier. The
        ''' anchor at pile.Index supplies Qshaft and QuT. The allowable value is the smaller of the
        ''' factored shaft value and the factored QuT scaled by a ratio of two stored constants.
        ''' </summary>
        Public Sub SetAxialStructuralCapacity_Helical(ByRef section As SummaryTableBuilder.DesignSection, ByRef pile As MOD_Helical.Helical_Pile, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef stage As Integer, ByRef anchors As MOD_Helical.Helical_Anchor(), ByRef report As FormulaFormatting.FractionBuilder, ByRef results As MOD_HelicalPileResults.HelicalPileResults)
            Dim strFactor As Double
            If settings.PileSTRcode >= BinaryResources.GetInt(1) Then
                report.Add_SimpleText(TextDecoder.Decode("", 59509) & BuildingCodeTables.Standards(settings.PileSTRcode).CodeName)
                Dim codeSet As BuildingCodeTables.CodeSet = BuildingCodeTables.Standards(settings.PileSTRcode)
                ' Only this branch writes the factor derivation into the report; the settings
                ' branch below adds nothing until the shared line that prints strFactor.
                strFactor = codeSet.ReturnDesignAlpha(BinaryResources.GetInt(0), section.ProjectInfo, anchors(pile.Index).Fy, pile, anchors(pile.Index).Dp, BinaryResources.GetInt(3), BinaryResources.GetInt(1) <> 0, TextDecoder.Decode("", 63079), TextDecoder.Decode("", 62953), report)
            Else
                strFactor = settings.MyTB.AllSTR
                If section.Stages(stage).Use_UserTiebackSTRFS Then
                    ' Unlike the non-helical route, the tieback override here is not divided into
                    ' a stored numerator; the stage value becomes the multiplier as it stands.
                    strFactor = section.Stages(stage).FS_TiebackSTR
                End If
            End If

            report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61815), CStr(Math.Round(strFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57651))
            report.Add_SimpleEqual(TextDecoder.Decode("", 58479), TextDecoder.Decode("", 63044), CStr(Math.Round(anchors(pile.Index).Qshaft, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.ForceUnit & TextDecoder.Decode("", 59242))
            report.Add_SimpleEqual(TextDecoder.Decode("", 58479), TextDecoder.Decode("", 57772), CStr(Math.Round(anchors(pile.Index).QuT, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.ForceUnit & TextDecoder.Decode("", 59238))

            ' The ultimate structural capacity is the unfactored Qshaft alone; QuT plays no part
            ' in it.
            results.PultSTR(stage) = anchors(pile.Index).Qshaft
            ' With strFactor 0.5, Qshaft 100 and QuT 80, the result is min(50, 40·r), where r is
            ' the stored ratio. The shaft term governs whenever 40·r is at least 50.
            results.PallSTR(stage) = Math.Min(anchors(pile.Index).Qshaft * strFactor, anchors(pile.Index).QuT * strFactor * BinaryResources.GetDouble(17) / BinaryResources.GetDouble(111))

            ' The two products in these report lines repeat the expressions from the Math.Min
            ' above, so a change to the formula must also be made here to keep the report
            ' consistent.
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59678), TextDecoder.Decode("", 63309), TextDecoder.Decode("", 58479), TextDecoder.Decode("", 63044), GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61815), CStr(Math.Round(anchors(pile.Index).Qshaft * strFactor, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.ForceUnit)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59678), TextDecoder.Decode("", 60542), TextDecoder.Decode("", 58479), TextDecoder.Decode("", 57772), TextDecoder.Decode("", 57893) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61815), CStr(Math.Round(anchors(pile.Index).QuT * strFactor * BinaryResources.GetDouble(17) / BinaryResources.GetDouble(111), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.ForceUnit & TextDecoder.Decode("", 60679))
            report.Add_TwoParameterMinComma(TextDecoder.Decode("", 59678), TextDecoder.Decode("", 63563), TextDecoder.Decode("", 59678), TextDecoder.Decode("", 63309), TextDecoder.Decode("", 59678), TextDecoder.Decode("", 60542), CStr(Math.Round(results.PallSTR(stage), CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.ForceUnit)

            ' Runs after PallSTR is set and before the tension copies. Whatever the corrosion
            ' routine leaves in this stage's results is therefore what the tension entries
            ' receive.
            If settings.ExamineDesignLife Then
                CalculateCapacityDueToCorrosion(stage, anchors(pile.Index), report, results)
            End If

            ' Helical piles get identical tension and compression structural capacities.
            results.PultSTRtension(stage) = results.PultSTR(stage)
            results.PallSTRtension(stage) = results.PallSTR(stage)
        End Sub

        ''' <summary>
        ''' Walks the stages from a stored start index up to GetNumberOfStages and skips stages
        ''' where the pile is inactive. Wave and flood pressures are handled independently, so a
        ''' stage can receive both. Each block fills a fresh SoilCodeSet through
        ''' Return_TempUserCode.
        ''' </summary>
        Public Sub CalculateWaveAndFlowPressuresForAllStagesSinglePile(ByRef section As SummaryTableBuilder.DesignSection, ByRef pile As MOD_Helical.Helical_Pile, ByRef results As MOD_HelicalPileResults.HelicalPileResults)
            For st As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages() Step BinaryResources.GetInt(0)
                If pile.IsActive(st) Then
                    ' Wave loads are computed only when the design method is above a stored
                    ' threshold and the stage's lateral assumptions do not ignore them.
                    If section.Stages(st).WaveSettings.DesignMethod > BinaryResources.GetInt(1) AndAlso Not section.Stages(st).GeneralInfo.LateralAssume.IgnoreWaveLoads Then
                        Dim waveResult As New DeformationPlotHelpers.PileRecord()
                        Dim tempCode As New SoilCodeDefaults.SoilCodeSet()
                        section.Return_TempUserCode(st, tempCode)
                        Dim loadFactor As Double = BinaryResources.GetDouble(9)
                        Dim waveAngle As Double = BinaryResources.GetDouble(8)
                        section.Stages(st).WaveSettings.CalculateWavePressures(st, section, pile, results.MyXML(st), waveResult, BinaryResources.GetInt(1) <> 0, tempCode, BinaryResources.GetInt(1) <> 0, loadFactor)
                        ' Radius works as a marker here: results are copied onto stress points
                        ' only when the wave calculation moved it off the stored default. The
                        ' direction passed on is the fixed waveAngle, not the pile's plan angle.
                        If waveResult.Radius <> BinaryResources.GetDouble(8) Then
                            PassWaveResultsToHelicalPileResults(st, results, waveResult, waveAngle)
                        End If
                    End If

                    If section.Stages(st).FloodSettings.CalculationMode > BinaryResources.GetInt(1) Then
                        Dim floodCode As New SoilCodeDefaults.SoilCodeSet()
                        section.Return_TempUserCode(st, floodCode)
                        Dim floodFactor As Double = BinaryResources.GetDouble(9)
                        Dim capAngle As Double = BinaryResources.GetDouble(8)
                        Dim offset As Double = BinaryResources.GetDouble(8)
                        Dim clearDistance As Double = BinaryResources.GetDouble(8)
                        ' The flood call gets the pile's own coordinates and its plan angle in
                        ' radians. Offset, cap angle and clear distance all stay at stored
                        ' defaults, unlike the pile-cap route, which passes the flow angle and a
                        ' computed clear distance.
                        DebrisLoadModule.Context.CalculateFloodPressuresOnPileElement(section, st, pile, pile.X, pile.Y, GeometryHelpers.ToRadians(pile.AnglePlan), results, floodCode.Cases(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, floodFactor, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, results.MyXML(st), offset, capAngle, clearDistance, BinaryResources.GetDouble(8))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Pile-cap flood handling runs when the calculation mode is nonzero. Each single-pile call
        ''' tests the mode against its own threshold. Side-wall flow is computed even when skipPiles
        ''' suppresses the per-pile loop.
        ''' </summary>
        Public Sub CalculateFlowPressuresPileCapAllPiles(ByRef project As CountryLookup.ProjectModel, ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef footing As FootingModule.Footing, ByRef angle As Double, ByRef skipPiles As Boolean)
            If section.Stages(stage).FloodSettings.CalculationMode <> 0 Then
                If Not skipPiles Then
                    ' Passes the loop index as pileIndex so the shielding test can leave out the
                    ' pile being checked.
                    For i As Integer = BinaryResources.GetInt(1) To footing.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        CalculateFlowPressuresPileCapSinglePile(stage, section, footing.Piles(i).Element.MyPile, footing.Piles(i).Element.MyRes, footing, angle, i, project)
                    Next
                End If
                If footing.UseSideWalls Then
                    Dim wallCode As New SoilCodeDefaults.SoilCodeSet()
                    section.Return_TempUserCode(stage, wallCode)
                    Dim wallFactor As Double = BinaryResources.GetDouble(9)
                    Dim wallFlag As Boolean = BinaryResources.GetInt(1) <> 0
                    SoilSpringSetup.MseCalculator.FlowCalculationsFooringSideWalls(stage, footing, section, wallCode, wallFlag, wallFactor)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Computes flood pressures for one pile in a cap. The clear distance stays at its stored
        ''' default when the pile lies inside another pile's flow zone; otherwise it is measured to
        ''' the neighbouring piles.
        ''' </summary>
        Public Sub CalculateFlowPressuresPileCapSinglePile(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef pile As MOD_Helical.Helical_Pile, ByRef results As MOD_HelicalPileResults.HelicalPileResults, ByRef footing As FootingModule.Footing, ByRef angle As Double, ByRef pileIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            If section.Stages(stage).FloodSettings.CalculationMode > BinaryResources.GetInt(1) Then
                Dim tempCode As New SoilCodeDefaults.SoilCodeSet()
                section.Return_TempUserCode(stage, tempCode)
                Dim loadFactor As Double = BinaryResources.GetDouble(9)
                Dim capAngle As Double = angle
                Dim offset As Double = BinaryResources.GetDouble(8)
                Dim clearDistance As Double = BinaryResources.GetDouble(8)
                ' A stored value is passed as spreadAngle and replaces the default of 30 degrees.
                If Not PileIsInFlowZoneOfAnotherPile(project, pile, pileIndex, footing.Piles, angle, section.ProjectInfo, BinaryResources.GetDouble(195)) Then
                    clearDistance = ClearDistanceBetweenPilesForWaterFlow(pile, pileIndex, footing.Piles, section.ProjectInfo, angle, project)
                End If
                DebrisLoadModule.Context.CalculateFloodPressuresOnPileElement(section, stage, pile, pile.X, pile.Y, GeometryHelpers.ToRadians(pile.AnglePlan), results, tempCode.Cases(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, loadFactor, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, results.MyXML(stage), offset, capAngle, clearDistance, BinaryResources.GetDouble(8))
            End If
        End Sub

        ''' <summary>
        ''' Tests whether the pile lies inside the flow-wake polygon of any other pile in the list.
        ''' Each wake has four vertices in local coordinates: a near edge at a stored x whose
        ''' half-width is the other pile's diameter over a stored divisor, and a far edge at
        ''' zoneLength·diameter whose half-width grows by zoneLength·diameter·tan(spreadAngle). With
        ''' diameter 0.6 and spreadAngle 30, that growth is about 0.346·zoneLength.
        ''' </summary>
        Public Function PileIsInFlowZoneOfAnotherPile(ByRef project As CountryLookup.ProjectModel, ByRef pile As MOD_Helical.Helical_Pile, ByRef pileIndex As Integer, ByRef piles As List(Of FootingModule.FootingPile), ByRef angle As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, Optional ByRef spreadAngle As Double = 30) As Boolean
            For i As Integer = BinaryResources.GetInt(1) To piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If i <> pileIndex Then
                    ' Only four entries of these arrays are written: two vertices on the positive
                    ' y side and their mirror images.
                    Dim xs(BinaryResources.GetInt(15) - 1) As Double
                    Dim ys(BinaryResources.GetInt(15) - 1) As Double
                    Dim other As MOD_Helical.Helical_Pile = piles(i).Element.MyPile
                    Dim diameter, zoneLength As Double
                    diameter = other.GetDiameterBasic(BinaryResources.GetInt(1), info)
                    zoneLength = BinaryResources.GetDouble(195)
                    xs(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                    xs(BinaryResources.GetInt(0)) = zoneLength * diameter
                    xs(BinaryResources.GetInt(3)) = xs(BinaryResources.GetInt(0))
                    xs(BinaryResources.GetInt(2)) = xs(BinaryResources.GetInt(1))
                    ys(BinaryResources.GetInt(1)) = diameter / BinaryResources.GetDouble(11)
                    ys(BinaryResources.GetInt(0)) = ys(BinaryResources.GetInt(1)) + zoneLength * diameter * Math.Tan(GeometryHelpers.ToRadians(spreadAngle))
                    ys(BinaryResources.GetInt(3)) = -ys(BinaryResources.GetInt(0))
                    ys(BinaryResources.GetInt(2)) = -ys(BinaryResources.GetInt(1))
                    Dim moveY, moveX As Double
                    ' The wake is rotated by the flow angle only when that angle differs from the
                    ' stored default; moveX and moveY serve as the rotation arguments before being
                    ' reused as the translation.
                    If angle <> BinaryResources.GetDouble(8) Then
                        moveY = BinaryResources.GetDouble(8)
                        moveX = BinaryResources.GetDouble(8)
                        GeometryHelpers.Rotate_CoordinatesMult(xs, ys, moveY, moveX, angle)
                    End If
                    moveX = piles(i).Element.X()
                    moveY = CDbl(piles(i).Element.Y())
                    ' The translation uses the other pile's element position, so each wake starts
                    ' at that pile and extends downstream from it.
                    GeometryHelpers.Move_Coordinates(xs, ys, moveX, moveY)
                    If GeometryHelpers.PointInPolygon(xs, ys, pile.X, pile.Y) Then
                        ' Returns at the first polygon that contains the pile, so later piles are
                        ' not examined.
                        Return BinaryResources.GetInt(0) <> 0
                    End If
                End If
            Next
            Return BinaryResources.GetInt(1) <> 0
        End Function

        ''' <summary>
        ''' Adds wave pressure to each stress point's uWaveX and uWaveY, scaled by the point's width
        ''' in that direction and split by cos and sin of the angle. The additions use +=, so
        ''' calling this twice for a stage doubles the load.
        ''' </summary>
        Public Sub PassWaveResultsToHelicalPileResults(ByRef stage As Integer, ByRef results As MOD_HelicalPileResults.HelicalPileResults, ByRef wave As DeformationPlotHelpers.PileRecord, ByRef angle As Double)
            For i As Integer = BinaryResources.GetInt(1) To results.StressPoints(stage).uWaveX.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' The first band is Depth < Z < Spacing; pressure is obtained from
                ' Find_VALinBetweenX with Spacing/Radius and Depth/stored value as the bounding
                ' pairs.
                If If(Not (results.StressPoints(stage).Z(i) <= wave.Depth), 1, 0) = BinaryResources.GetInt(1) And If(Not (results.StressPoints(stage).Z(i) >= wave.Spacing), 1, 0) = BinaryResources.GetInt(1) Then
                    Dim pressure As Double
                    pressure = GeometryHelpers.Find_VALinBetweenX(results.StressPoints(stage).Z(i), wave.Spacing, wave.Radius, wave.Depth, BinaryResources.GetDouble(8))
                    results.StressPoints(stage).uWaveX(i) += results.StressPoints(stage).xWidth(i) * pressure * Math.Cos(angle)
                    results.StressPoints(stage).uWaveY(i) += results.StressPoints(stage).yWidth(i) * pressure * Math.Sin(angle)
                ElseIf results.StressPoints(stage).Z(i) < wave.Spacing And If(Not (results.StressPoints(stage).Z(i) >= wave.Height), 1, 0) = BinaryResources.GetInt(1) Then
                    Dim lowerPressure As Double = GeometryHelpers.Find_VALinBetweenX(results.StressPoints(stage).Z(i), wave.Height, wave.Thickness, wave.Spacing, wave.Radius)
                    results.StressPoints(stage).uWaveX(i) += results.StressPoints(stage).xWidth(i) * lowerPressure * Math.Cos(angle)
                    results.StressPoints(stage).uWaveY(i) += results.StressPoints(stage).yWidth(i) * lowerPressure * Math.Sin(angle)
                End If
            Next
        End Sub

    End Class

End Module
