Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Computes one plate's ultimate geotechnical value from SPT bearing lookups and returns
        ''' it. The value stored as CAPGEOULT_TENS goes back through sumpres_at_tip. It reads the
        ''' soil and pore water at the plate's X and Z, and asks SoilRow for bearing pressure with
        ''' an offset of Helix_Width_ft_total on each side of the plate. Both pressures are scaled
        ''' by plateResults.Ah, and inputs and results are recorded in the per-pile arrays of
        ''' plateResults at index ipile. Each step is written to myProgressReport in calculation
        ''' order, so report lines must stay in step with the calculation.
        ''' </summary>
        Public Function CalculatePlateCapGEO_ULT_SPT(ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef ipile As Integer,
                                                     ByRef parent As StageListHelpers.StageSettings, ByRef x As FlowBoundaryHelpers.AnalysisOptions,
                                                     ByRef bSoils As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                                                     ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef project3d As SummaryTableBuilder.DesignSection,
                                                     ByRef useorientations As Boolean,
                                                     ByRef theMeanPile As MOD_Helical.Helical_Pile, ByRef SoilRow As SptAnalysis.BoringRecord,
                                                     ByRef spt_bearing_analysis_method As SptAnalysis.SPT_Bearing_Analysis,
                                                     ByRef sumpres_at_tip As Double, ByRef myProgressReport As FormulaFormatting.FractionBuilder,
                                                     ByRef PileNotes As String, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                     ByRef units_info As CountryLookup.ProjectModel) As Double
            ' Set first so the ByRef output already holds the resource 8 value before the second
            ' bearing lookup assigns it.
            sumpres_at_tip = BinaryResources.GetDouble(8)
            Dim qult_plate_net As Double
            Dim Soil As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)

            Dim FS_Tip As Double
            Dim FR_Tip As Double
            ' kpsf is the divisor for cohesion. The resource 86 value is used unless UnitSystem
            ' reaches the resource int 3 threshold, in which case the unit table's w replaces it.
            Dim kpsf As Double = BinaryResources.GetDouble(86)
            If project3d.ProjectInfo.UnitSystem >= BinaryResources.GetInt(3) Then
                kpsf = CountryLookup.GeneralInfo().w
                CountryLookup.GeneralInfo()
            End If

            Dim geoMaxPressure As Double
            Dim uat_pile As Double
            Dim uw_el_pile As Double
            Dim qult_up As Double
            Dim iwater As Integer
            Dim FS_mobilization As Double
            Dim Helix_Width_ft_total As Double
            Dim qult_plate_spt_bearing_tip_top As Double
            Dim qult_plate_spt_bearing_bot_top As Double
            Dim qult_plate_spt_bearing_tip_base As Double
            Dim qult_plate_spt_bearing_bot_base As Double
            Dim cap As Double

            ' The cohesion, the friction angle and the layer kept in MySL all come from this one
            ' lookup at the plate's X and Z for this pile.
            Soil = UnitConversions.SoilAt_XYZ(ipile, plateResults.X, plateResults.Z, project3d, bSoils, soilLayers, codeSet,
                                              BinaryResources.GetInt(1) <> 0, useorientations,
                                              BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, units_info)

            ' FS_Tip is stored unchanged as plateResults.c at the end.
            FS_Tip = Soil.Cohesion / kpsf
            ' The inverse ratio is applied when PHI is stored, so PHI ends up as the layer's
            ' friction angle, rounded. For example, an angle of 32 goes in and 32 comes back out.
            FR_Tip = Soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            Try
                ' The layer is kept per pile so that EurRatio can be set on it after both lookups.
                plateResults.MySL(ipile) = Soil
            Catch ex As Exception

            End Try

            ' The pore pressure at the plate and the water elevation feed the SVE call below.
            uat_pile = FlowBoundaryHelpers.Water_UatXYZ(ipile, project3d, plateResults.X, plateResults.Z, BinaryResources.GetDouble(8), project3d.ProjectInfo)
            uw_el_pile = FlowBoundaryHelpers.Water_EL(ipile, plateResults.X, project3d, iwater)

            ' Sets the window factor: the resource 11 value by default, or the resource 83 value
            ' for helical piles.
            FS_mobilization = BinaryResources.GetDouble(11)

            If theMeanPile.IsHelical() Then
                FS_mobilization = BinaryResources.GetDouble(83)
            End If

            ' This is the offset applied above and below the plate. For example, D = 1.5,
            ' ProjectInfo.x = 1 and a factor of 2 give 3, so a plate at Z = 20 is reported against
            ' 17 for the first lookup and 23 for the second.
            Helix_Width_ft_total = plateResults.D * project3d.ProjectInfo.x * FS_mobilization

            ' qult_up is the SVE value at the plate, built from the water values just found. It is
            ' the divisor for geoMaxPressure and is stored as V_SVE.
            qult_up = SurfaceCalculations.SVE(ipile, plateResults.X, plateResults.Z, uw_el_pile, uat_pile,
                                              bSoils, BinaryResources.GetInt(0) <> 0, project3d.ProjectInfo.UnitSystem,
                                              soilLayers, project3d, BinaryResources.GetInt(0) <> 0, useorientations,
                                              SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, units_info)

            ' Each part is placed by the index read from its resource slot, not by the order of
            ' assignment. String.Concat joins the parts in array order and treats unfilled slots
            ' as empty. The line shows the plate Z and Z minus the offset, each followed by the
            ' unit label pan.
            Dim pointText As String() = New String(BinaryResources.GetInt(17) - 1) {}
            pointText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61169)
            pointText(BinaryResources.GetInt(0)) = CStr(Math.Round(plateResults.Z, BinaryResources.GetInt(2)))
            pointText(BinaryResources.GetInt(3)) = CountryLookup.GeneralInfo().pan
            pointText(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60283)
            pointText(BinaryResources.GetInt(15)) = CStr(Math.Round(plateResults.Z - Helix_Width_ft_total, BinaryResources.GetInt(2)))
            pointText(BinaryResources.GetInt(16)) = CountryLookup.GeneralInfo().pan
            Dim reportText As String = String.Concat(pointText)
            myProgressReport.Add_SimpleText(reportText)

            ' The first lookup uses the positive offset and this pile's MyNSPT entry. The resource
            ' 11 value is passed whether or not the pile is helical. The two tip variables passed
            ' here are later stored as Esoil and Gsoil.
            qult_plate_net = SoilRow.GetLowBearingPressure(ipile, project3d, parent, bSoils, soilLayers, codeSet, spt_bearing_analysis_method,
                                                           plateResults.Z, plateResults.X, BinaryResources.GetDouble(11), Helix_Width_ft_total,
                                                           useorientations, BinaryResources.GetInt(0) <> 0,
                                                           qult_plate_spt_bearing_tip_top, qult_plate_spt_bearing_tip_base,
                                                           plateResults.MyNSPT(ipile), myProgressReport, theMeanPile.PileInstallMethod, cap, units_info)

            ' Uses the same layout as the first report line, but with the second label and Z plus
            ' the offset.
            Dim pointText2 As String() = New String(BinaryResources.GetInt(17) - 1) {}
            pointText2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59044)
            pointText2(BinaryResources.GetInt(0)) = CStr(Math.Round(plateResults.Z, BinaryResources.GetInt(2)))
            pointText2(BinaryResources.GetInt(3)) = CountryLookup.GeneralInfo().pan
            pointText2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60283)
            pointText2(BinaryResources.GetInt(15)) = CStr(Math.Round(plateResults.Z + Helix_Width_ft_total, BinaryResources.GetInt(2)))
            pointText2(BinaryResources.GetInt(16)) = CountryLookup.GeneralInfo().pan
            reportText = String.Concat(pointText2)
            myProgressReport.Add_SimpleText(reportText)

            ' The second lookup uses the negated offset and MyNSPT_TENS, and its result ends up as
            ' CAPGEOULT_TENS. cap is passed to both lookups, so the EurRatio saved at the end is
            ' whatever cap holds after this one.
            sumpres_at_tip = SoilRow.GetLowBearingPressure(ipile, project3d, parent, bSoils, soilLayers, codeSet, spt_bearing_analysis_method,
                                                           plateResults.Z, plateResults.X, BinaryResources.GetDouble(11), -Helix_Width_ft_total,
                                                           useorientations, BinaryResources.GetInt(0) <> 0,
                                                           qult_plate_spt_bearing_bot_top, qult_plate_spt_bearing_bot_base,
                                                           plateResults.MyNSPT_TENS(ipile), myProgressReport, theMeanPile.PileInstallMethod, cap, units_info)

            ' The ratio is formed only when qult_up exceeds the resource 8 value. Otherwise both
            ' pressures are replaced by that value, and geoMaxPressure keeps the Double default of
            ' 0, which nQ then stores.
            If qult_up > BinaryResources.GetDouble(8) Then
                ' For example, a pressure of 40 over a qult_up of 8 gives 5, plus the resource 9
                ' value.
                geoMaxPressure = qult_plate_net / qult_up + BinaryResources.GetDouble(9)

                ' Only geoMaxPressure is numeric in this report entry; the other arguments are
                ' decoded labels.
                myProgressReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62500), TextDecoder.Decode("", 60567),
                                                                           TextDecoder.Decode("", 60463), "",
                                                                           TextDecoder.Decode("", 60257), TextDecoder.Decode("", 60567),
                                                                           TextDecoder.Decode("", 61415), GeometryHelpers.ConfigTextFour,
                                                                           TextDecoder.Decode("", 58117),
                                                                           CStr(Math.Round(geoMaxPressure, BinaryResources.GetInt(2))),
                                                                           TextDecoder.Decode("", 59715))

            Else
                qult_plate_net = BinaryResources.GetDouble(8)
                sumpres_at_tip = BinaryResources.GetDouble(8)
            End If

            ' Both directions are scaled by the same Ah. For example, 20 times an Ah of 0.5 gives
            ' 10, which is then reported with UnitName.
            qult_plate_net *= plateResults.Ah
            sumpres_at_tip *= plateResults.Ah

            ' Reports the returned value after the pile notes; the next call reports
            ' sumpres_at_tip the same way.
            myProgressReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 60154), PileNotes & TextDecoder.Decode("", 58279),
                                                      TextDecoder.Decode("", 60567), TextDecoder.Decode("", 60972),
                                                      TextDecoder.Decode("", 59829), TextDecoder.Decode("", 61942),
                                                      CStr(Math.Round(qult_plate_net, BinaryResources.GetInt(2))),
                                                      CountryLookup.Project3D.GeneralInfo.UnitName)

            myProgressReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 60154), PileNotes & TextDecoder.Decode("", 59683),
                                                      TextDecoder.Decode("", 60567), TextDecoder.Decode("", 60861),
                                                      TextDecoder.Decode("", 59829), TextDecoder.Decode("", 61942),
                                                      CStr(Math.Round(sumpres_at_tip, BinaryResources.GetInt(2))),
                                                      CountryLookup.Project3D.GeneralInfo.UnitName)

            ' Results are written only after both lookups and the Ah scaling. CAPGEOULT and
            ' CAPGEOULT_TENS therefore hold scaled values, while Esoil and Gsoil hold the tip
            ' values from the first lookup only.
            plateResults.Esoil(ipile) = qult_plate_spt_bearing_tip_top
            plateResults.Gsoil(ipile) = qult_plate_spt_bearing_tip_base
            ' MySL(ipile) was set from Soil above, and EurRatio takes cap as left by the second
            ' lookup.
            plateResults.MySL(ipile).EurRatio = cap
            plateResults.PHI(ipile) = Math.Round(FR_Tip * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))
            plateResults.c(ipile) = FS_Tip
            plateResults.nQ(ipile) = geoMaxPressure
            plateResults.V_SVE(ipile) = qult_up
            plateResults.CAPGEOULT(ipile) = qult_plate_net
            plateResults.CAPGEOULT_TENS(ipile) = sumpres_at_tip

            ' The caller gets the scaled first-lookup value here and the second value through
            ' sumpres_at_tip.
            Return qult_plate_net
        End Function
        ''' <summary>
        ''' Follows the same flow as CalculatePlateCapGEO_ULT_SPT, but after each SPT lookup the
        ''' pressure is replaced by a formula chosen by analysisSettings.TXdotMethod. Method 0 uses
        ''' PointBearing, 1 uses PointBearingSalman with RQBASE, and 2 uses PointBearingSalman2024
        ''' with RQBASE2 and REBASE. Any other TXdotMethod value keeps the SPT lookup result, since
        ''' neither Select Case has a Case Else.
        ''' </summary>
        Public Function CalculatePlateCapGEO_ULT_TexasCone(ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef ipile As Integer,
                                                           ByRef parent As StageListHelpers.StageSettings, ByRef x As FlowBoundaryHelpers.AnalysisOptions,
                                                           ByRef bSoils As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                                                           ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef project3d As SummaryTableBuilder.DesignSection,
                                                           ByRef useorientations As Boolean,
                                                           ByRef theMeanPile As MOD_Helical.Helical_Pile, ByRef SoilRow As SptAnalysis.BoringRecord,
                                                           ByRef spt_bearing_analysis_method As SptAnalysis.SPT_Bearing_Analysis,
                                                           ByRef sumpres_at_tip As Double, ByRef myProgressReport As FormulaFormatting.FractionBuilder,
                                                           ByRef PileNotes As String, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                           ByRef units_info As CountryLookup.ProjectModel) As Double
            ' Set first, as in the SPT method, so the ByRef output holds a value before any
            ' lookup.
            sumpres_at_tip = BinaryResources.GetDouble(8)
            Dim qult_plate_net As Double
            Dim Soil As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)

            Dim FS_Tip As Double
            Dim FR_Tip As Double
            ' The same rule applies as in the SPT method: the resource 86 value is used unless
            ' UnitSystem reaches the resource int 3 threshold.
            Dim kpsf As Double = BinaryResources.GetDouble(86)
            If project3d.ProjectInfo.UnitSystem >= BinaryResources.GetInt(3) Then
                kpsf = CountryLookup.GeneralInfo().w
                CountryLookup.GeneralInfo()
            End If

            Dim geoMaxPressure As Double
            Dim uat_pile As Double
            Dim uw_el_pile As Double
            Dim qult_up As Double
            Dim iwater As Integer
            Dim FS_mobilization As Double
            Dim Helix_Width_ft_total As Double
            Dim qult_plate_spt_bearing_tip_top As Double
            Dim qult_plate_spt_bearing_bot_top As Double
            Dim qult_plate_spt_bearing_tip_base As Double
            Dim qult_plate_spt_bearing_bot_base As Double
            Dim cap As Double
            Dim unit_conversion_point_bearing As Double

            ' The formula branches read this soil back from plateResults.MySL(ipile) rather than
            ' from Soil.
            Soil = UnitConversions.SoilAt_XYZ(ipile, plateResults.X, plateResults.Z, project3d, bSoils, soilLayers, codeSet,
                                              BinaryResources.GetInt(1) <> 0, useorientations,
                                              BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, units_info)

            FS_Tip = Soil.Cohesion / kpsf
            ' This conversion is undone when PHI is stored, giving the rounded friction angle.
            FR_Tip = Soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            Try
                ' This store must happen before the Select Case blocks, since every formula branch
                ' reads plateResults.MySL(ipile).
                plateResults.MySL(ipile) = Soil
            Catch ex As Exception

            End Try

            uat_pile = FlowBoundaryHelpers.Water_UatXYZ(ipile, project3d, plateResults.X, plateResults.Z, BinaryResources.GetDouble(8), project3d.ProjectInfo)
            uw_el_pile = FlowBoundaryHelpers.Water_EL(ipile, plateResults.X, project3d, iwater)

            FS_mobilization = BinaryResources.GetDouble(11)

            If theMeanPile.IsHelical() Then
                FS_mobilization = BinaryResources.GetDouble(83)
            End If

            ' The offset sets only the SPT lookups and the report elevations; the formula branches
            ' do not take it.
            Helix_Width_ft_total = plateResults.D * project3d.ProjectInfo.x * FS_mobilization

            qult_up = SurfaceCalculations.SVE(ipile, plateResults.X, plateResults.Z, uw_el_pile, uat_pile,
                                              bSoils, BinaryResources.GetInt(0) <> 0, project3d.ProjectInfo.UnitSystem,
                                              soilLayers, project3d, BinaryResources.GetInt(0) <> 0, useorientations,
                                              SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, units_info)

            Dim pointText As String() = New String(BinaryResources.GetInt(17) - 1) {}
            pointText(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59649)
            pointText(BinaryResources.GetInt(0)) = CStr(Math.Round(plateResults.Z, BinaryResources.GetInt(2)))
            pointText(BinaryResources.GetInt(3)) = CountryLookup.GeneralInfo().pan
            pointText(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59847)
            pointText(BinaryResources.GetInt(15)) = CStr(Math.Round(plateResults.Z - Helix_Width_ft_total, BinaryResources.GetInt(2)))
            pointText(BinaryResources.GetInt(16)) = CountryLookup.GeneralInfo().pan
            Dim reportText As String = String.Concat(pointText)
            myProgressReport.Add_SimpleText(reportText)

            ' The pressure returned here is overwritten by any of the three TXdotMethod branches.
            ' The tip variables and cap passed to it still feed Esoil, Gsoil and EurRatio.
            qult_plate_net = SoilRow.GetLowBearingPressure(ipile, project3d, parent, bSoils, soilLayers, codeSet, spt_bearing_analysis_method,
                                                           plateResults.Z, plateResults.X, BinaryResources.GetDouble(11), Helix_Width_ft_total,
                                                           useorientations, BinaryResources.GetInt(0) <> 0,
                                                           qult_plate_spt_bearing_tip_top, qult_plate_spt_bearing_tip_base,
                                                           plateResults.MyNSPT(ipile), myProgressReport, theMeanPile.PileInstallMethod, cap, units_info)

            ' The stress conversion is obtained once, from resource int 0 and the project unit
            ' system. It is shared by every formula branch in both directions.
            unit_conversion_point_bearing = UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(0), project3d.ProjectInfo.UnitSystem)

            Select Case analysisSettings.TXdotMethod
                Case 0

                    ' MyNSPT(ipile) is read after the lookup above, so the formula sees the entry
                    ' as it stands after that call.
                    qult_plate_net = SoilFormulas.BearingFormulas.PointBearing(plateResults.MySL(ipile), plateResults.MyNSPT(ipile), unit_conversion_point_bearing, myProgressReport)

                Case 1

                    ' This is the plate's depth below the surface of stage resource 1 at the plate
                    ' X, floored at the resource 8 value. For example, a surface at 100 and Z = 85
                    ' give 15, while Z = 105 gives -5, which is raised to the floor.
                    Dim capDepth As Double = Math.Max(SurfaceCalculations.Y_SurfaceNoWalls(BinaryResources.GetInt(1), plateResults.X, project3d.Stages(BinaryResources.GetInt(1))) - plateResults.Z, BinaryResources.GetDouble(8))

                    ' RQBASE at that depth, together with ForceHardShale, drives the
                    ' PointBearingSalman result.
                    Dim RQBASE As Double = SoilRow.GetRQDatDepth(capDepth)

                    qult_plate_net = SoilFormulas.BearingFormulas.PointBearingSalman(plateResults.MySL(ipile), plateResults.MyNSPT(ipile), unit_conversion_point_bearing, myProgressReport, RQBASE, analysisSettings.ForceHardShale)

                Case 2
                    ' The depth is the same as in case 1, and both GetRQDatDepth and GetRECatDepth
                    ' are read at it.
                    Dim capDepth2 As Double = Math.Max(SurfaceCalculations.Y_SurfaceNoWalls(BinaryResources.GetInt(1), plateResults.X, project3d.Stages(BinaryResources.GetInt(1))) - plateResults.Z, BinaryResources.GetDouble(8))

                    Dim RQBASE2 As Double = SoilRow.GetRQDatDepth(capDepth2)
                    Dim REBASE As Double = SoilRow.GetRECatDepth(capDepth2)

                    ' The 2024 variant also takes SalmanUseRockQU, the project info and
                    ' SalmanDontLimitTCPto2INCH from the settings.
                    qult_plate_net = SoilFormulas.BearingFormulas.PointBearingSalman2024(plateResults.MySL(ipile), plateResults.MyNSPT(ipile), unit_conversion_point_bearing, myProgressReport, RQBASE2, REBASE,
                                                                                         analysisSettings.SalmanUseRockQU,
                                                                                         project3d.ProjectInfo,
                                                                                         analysisSettings.SalmanDontLimitTCPto2INCH)
            End Select

            ' The second report line, with Z plus the offset, is written before the second lookup
            ' so the report follows the calculation order.
            Dim pointText2 As String() = New String(BinaryResources.GetInt(17) - 1) {}
            pointText2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58143)
            pointText2(BinaryResources.GetInt(0)) = CStr(Math.Round(plateResults.Z, BinaryResources.GetInt(2)))
            pointText2(BinaryResources.GetInt(3)) = CountryLookup.GeneralInfo().pan
            pointText2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59847)
            pointText2(BinaryResources.GetInt(15)) = CStr(Math.Round(plateResults.Z + Helix_Width_ft_total, BinaryResources.GetInt(2)))
            pointText2(BinaryResources.GetInt(16)) = CountryLookup.GeneralInfo().pan
            reportText = String.Concat(pointText2)
            myProgressReport.Add_SimpleText(reportText)

            ' The second lookup uses the negated offset and MyNSPT_TENS. Like the first, its
            ' pressure is superseded by the matching TXdotMethod branch below.
            sumpres_at_tip = SoilRow.GetLowBearingPressure(ipile, project3d, parent, bSoils, soilLayers, codeSet, spt_bearing_analysis_method,
                                                           plateResults.Z, plateResults.X, BinaryResources.GetDouble(11), -Helix_Width_ft_total,
                                                           useorientations, BinaryResources.GetInt(0) <> 0,
                                                           qult_plate_spt_bearing_bot_top, qult_plate_spt_bearing_bot_base,
                                                           plateResults.MyNSPT_TENS(ipile), myProgressReport, theMeanPile.PileInstallMethod, cap, units_info)

            ' Mirrors the first Select Case but reads MyNSPT_TENS(ipile). Depth, RQBASE and REBASE
            ' are recomputed from the same X and Z, so the branches differ from the first block
            ' only in that entry.
            Select Case analysisSettings.TXdotMethod
                Case 0

                    sumpres_at_tip = SoilFormulas.BearingFormulas.PointBearing(plateResults.MySL(ipile), plateResults.MyNSPT_TENS(ipile), unit_conversion_point_bearing, myProgressReport)

                Case 1
                    Dim capDepth As Double = Math.Max(SurfaceCalculations.Y_SurfaceNoWalls(BinaryResources.GetInt(1), plateResults.X, project3d.Stages(BinaryResources.GetInt(1))) - plateResults.Z, BinaryResources.GetDouble(8))

                    Dim RQBASE As Double = SoilRow.GetRQDatDepth(capDepth)

                    sumpres_at_tip = SoilFormulas.BearingFormulas.PointBearingSalman(plateResults.MySL(ipile), plateResults.MyNSPT_TENS(ipile), unit_conversion_point_bearing, myProgressReport, RQBASE, analysisSettings.ForceHardShale)
                Case 2
                    Dim capDepth2 As Double = Math.Max(SurfaceCalculations.Y_SurfaceNoWalls(BinaryResources.GetInt(1), plateResults.X, project3d.Stages(BinaryResources.GetInt(1))) - plateResults.Z, BinaryResources.GetDouble(8))

                    Dim RQBASE2 As Double = SoilRow.GetRQDatDepth(capDepth2)
                    Dim REBASE As Double = SoilRow.GetRECatDepth(capDepth2)

                    sumpres_at_tip = SoilFormulas.BearingFormulas.PointBearingSalman2024(plateResults.MySL(ipile), plateResults.MyNSPT_TENS(ipile), unit_conversion_point_bearing, myProgressReport, RQBASE2, REBASE,
                                                                                         analysisSettings.SalmanUseRockQU,
                                                                                         project3d.ProjectInfo,
                                                                                         analysisSettings.SalmanDontLimitTCPto2INCH)
            End Select

            ' Uses the same guard as the SPT method. For methods 0 to 2, the ratio uses the
            ' formula pressure rather than the SPT lookup.
            If qult_up > BinaryResources.GetDouble(8) Then
                geoMaxPressure = qult_plate_net / qult_up + BinaryResources.GetDouble(9)

                myProgressReport.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60771), TextDecoder.Decode("", 57423),
                                                                           TextDecoder.Decode("", 62370), "",
                                                                           TextDecoder.Decode("", 63261), TextDecoder.Decode("", 57423),
                                                                           TextDecoder.Decode("", 57759), GeometryHelpers.ConfigTextFour,
                                                                           TextDecoder.Decode("", 60512),
                                                                           CStr(Math.Round(geoMaxPressure, BinaryResources.GetInt(2))),
                                                                           TextDecoder.Decode("", 59551))

            Else
                ' These replacements also discard the formula results when qult_up does not exceed
                ' the threshold.
                qult_plate_net = BinaryResources.GetDouble(8)
                sumpres_at_tip = BinaryResources.GetDouble(8)
            End If

            ' Scaling happens after the formula choice, so whichever value was chosen is
            ' multiplied by the same Ah.
            qult_plate_net *= plateResults.Ah
            sumpres_at_tip *= plateResults.Ah

            ' Reports the returned value after the pile notes; the next call reports
            ' sumpres_at_tip the same way.
            myProgressReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 60860), PileNotes & TextDecoder.Decode("", 57443),
                                                      TextDecoder.Decode("", 57423), TextDecoder.Decode("", 60449),
                                                      TextDecoder.Decode("", 62539), TextDecoder.Decode("", 59337),
                                                      CStr(Math.Round(qult_plate_net, BinaryResources.GetInt(2))),
                                                      CountryLookup.Project3D.GeneralInfo.UnitName)

            myProgressReport.Add_TwoParameterMultiply(TextDecoder.Decode("", 60860), PileNotes & TextDecoder.Decode("", 60649),
                                                      TextDecoder.Decode("", 57423), TextDecoder.Decode("", 58995),
                                                      TextDecoder.Decode("", 62539), TextDecoder.Decode("", 59337),
                                                      CStr(Math.Round(sumpres_at_tip, BinaryResources.GetInt(2))),
                                                      CountryLookup.Project3D.GeneralInfo.UnitName)

            ' Esoil and Gsoil come from the first SPT lookup even when a formula replaced its
            ' pressure. PHI, c, nQ and V_SVE follow the same rules as in the SPT method.
            plateResults.Esoil(ipile) = qult_plate_spt_bearing_tip_top
            plateResults.Gsoil(ipile) = qult_plate_spt_bearing_tip_base
            plateResults.MySL(ipile).EurRatio = cap
            plateResults.PHI(ipile) = Math.Round(FR_Tip * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))
            plateResults.c(ipile) = FS_Tip
            plateResults.nQ(ipile) = geoMaxPressure
            plateResults.V_SVE(ipile) = qult_up
            plateResults.CAPGEOULT(ipile) = qult_plate_net
            plateResults.CAPGEOULT_TENS(ipile) = sumpres_at_tip

            ' Returns the scaled value for the first direction; the second goes back through
            ' sumpres_at_tip.
            Return qult_plate_net
        End Function

    End Class


End Module
