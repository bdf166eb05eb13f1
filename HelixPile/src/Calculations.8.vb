Imports System.Math

Partial Friend Module Calculations
    Partial Public Class Tieback

        ''' <summary>
        ''' Returns a capacity for the fixed length of Supp along its inclined axis by one of three
        ''' paths: a closed form from grout pressure, a point-by-point integration of friction and
        ''' adhesion from effective stresses (support Type 0), or, with UseAdvancedSoil, an
        ''' integration of each soil's Bond value. Segment is ByRef and receives appended report
        ''' text, so the caller's string grows. If no path applies, CAPG keeps its initial zero and
        ''' that is returned.
        ''' </summary>
        Public Shared Function Tieback_CAPG(ID_PH As Integer, ByRef Supp As SoilReinforcement.Support, ByRef StageData As StageListHelpers.StageSettings, ByRef Wpress As FlowBoundaryHelpers.AnalysisOptions, ByRef Wall As WallAnalysis.RetainingWall, ByRef networkIn As BoringHelpers.Boring, ByVal nsteps As Integer, ByRef LoadMode As Integer, ByRef Stratigraphy As List(Of EarthPressure.SoilLayer2), ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef Section As SummaryTableBuilder.DesignSection, ByRef UseAdvancedSoil As Boolean, ByRef Params As Tieback, ByRef FS_equivalent_boring As Boolean, ByRef SoilOption As Boolean, ByRef Segment As String, ByRef Solver As WallAnalysis.WallSolver, ByRef PG_model As CountryLookup.ProjectModel) As Double
            ' Local Boring filled from networkIn. Every later stress, soil and layer lookup and
            ' each GenerateEquivalentBoringAtX call receives networkBounds rather than networkIn,
            ' so per-point boring work goes through this object.
            Dim networkBounds As New BoringHelpers.Boring(BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)

            Dim IDX As Integer
            Dim WaterEL As Double
            Dim Uw As Double
            Dim CAPG As Double
            Dim dz As Double
            Dim soil_back As EarthPressure.SoilLayer2
            Dim soil_front As EarthPressure.SoilLayer2
            Dim cohesion_factor As Double
            Dim length_factor As Double
            Dim layer_back As Integer
            Dim layer_front As Integer
            Dim AngleRad As Double
            Dim cohesion_with_Mult, FR_with_Mult, cohesionBD As Double

            networkIn.CopyTo(networkBounds, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

            ' All eight per-point arrays share one size derived from nsteps, and every IDX the
            ' loops reach up to nsteps must fall inside it. Entry GetInt(1) holds the point where
            ' the fixed length starts.
            Dim points_X(nsteps + BinaryResources.GetInt(0) - 1) As Double
            Dim points_Z(nsteps + BinaryResources.GetInt(0) - 1) As Double
            Dim Diam(nsteps + BinaryResources.GetInt(0) - 1) As Double
            Dim Skin_Friction(nsteps + BinaryResources.GetInt(0) - 1) As Double
            Dim sigma_v_eff(nsteps + BinaryResources.GetInt(0) - 1) As Double
            Dim sigma_H_eff_at_back(nsteps + BinaryResources.GetInt(0) - 1) As Double
            Dim sigma_Normal(nsteps + BinaryResources.GetInt(0) - 1) As Double
            Dim TB_Adhes(nsteps + BinaryResources.GetInt(0) - 1) As Double

            ' cohesion_factor divides every cohesion used below and is the same in both branches.
            ' length_factor depends on LoadMode and scales the pressured result and the final bond
            ' sum. A w of zero makes cohesion_factor non-finite rather than raising, since this is
            ' Double division.
            If LoadMode = BinaryResources.GetInt(0) Then
                cohesion_factor = BinaryResources.GetDouble(9) / Section.ProjectInfo.w
                length_factor = BinaryResources.GetDouble(235)
            Else
                cohesion_factor = BinaryResources.GetDouble(9) / Section.ProjectInfo.w
                length_factor = Section.ProjectInfo.w
                If LoadMode = BinaryResources.GetInt(16) Then
                    length_factor *= BinaryResources.GetDouble(236)
                End If
            End If

            ' AngleRad feeds Cos, Sin and Tan throughout. Each soil FrictionAngle goes through the
            ' same resource ratio before Tan, so both angles are converted the same way.
            AngleRad = Supp.Angle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)

            If Not UseAdvancedSoil Then
                ' Pressured closed form: no soil lookup is made, and capacity is linear in the
                ' fixed diameter (Dfix over ProjectInfo.z), Pressure, Lfix and length_factor.
                ' Doubling Lfix doubles CAPG.
                If Supp.Type = BinaryResources.GetInt(1) And Params.IsPressured Then
                    CAPG = BinaryResources.GetDouble(Code10) * (Params.Dfix / Section.ProjectInfo.z) * Params.Pressure * Supp.Lfix * length_factor
                    Segment = Segment & TextDecoder.Decode("pressure =", 62182) & CStr(Params.Pressure)
                ElseIf Supp.Type = 0 Then
                    ' The first point sits where the free length ends, measured back from
                    ' BaseOffset and Elevation along the anchor axis. Later points continue in the
                    ' same Cos/Sin direction.
                    points_X(BinaryResources.GetInt(1)) = Supp.BaseOffset - Supp.Lfree * Cos(AngleRad)
                    points_Z(BinaryResources.GetInt(1)) = Supp.Elevation - Supp.Lfree * Sin(AngleRad)

                    ' Water level and pore pressure at the point are inputs to SVE, so both must
                    ' be found before the effective vertical stress.
                    WaterEL = FlowBoundaryHelpers.Water_EL(ID_PH, Wpress, points_X(BinaryResources.GetInt(1)), Wall.X, Section.Walls(BinaryResources.GetInt(1)).Stages(ID_PH))
                    Uw = FlowBoundaryHelpers.Water_UatXYZ(ID_PH, Wpress, Wall, StageData, StageData, points_X(BinaryResources.GetInt(1)), points_Z(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), LoadMode, Section.ProjectInfo, Section, Solver, PG_model)

                    ' With FS_equivalent_boring, networkBounds is rebuilt for this X before SVE
                    ' and the soil lookups read it. The call is repeated at every point because
                    ' each point has its own X.
                    If FS_equivalent_boring Then
                        Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(ID_PH, points_X(BinaryResources.GetInt(1)), Section, networkBounds, Stratigraphy, PG_model)
                    End If

                    sigma_v_eff(BinaryResources.GetInt(1)) = SurfaceCalculations.SVE(PG_model.Slabs, ID_PH, points_X(BinaryResources.GetInt(1)), points_Z(BinaryResources.GetInt(1)), WaterEL, Uw, StageData, networkBounds, Wall, BinaryResources.GetInt(0) <> 0, LoadMode, Stratigraphy, Section, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, PG_model)

                    ' Diameter is constant along the fixed length; every later Diam entry copies
                    ' this one.
                    Diam(BinaryResources.GetInt(1)) = Params.Dfix / Section.ProjectInfo.z
                    ' dz times nsteps equals Lfix, e.g. Lfix 6 with nsteps 12 gives dz 0.5. An
                    ' nsteps of zero makes dz non-finite instead of raising an error.
                    dz = Supp.Lfix / nsteps

                    soil_front = UnitConversions.SoilAt_XYZ(ID_PH, points_X(BinaryResources.GetInt(1)), points_Z(BinaryResources.GetInt(1)), StageData, networkBounds, Wall, Stratigraphy, CodeSet, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, SoilOption, BinaryResources.GetInt(1) <> 0, PG_model.Slabs, PG_model, BinaryResources.GetDouble(8))
                    layer_front = UnitConversions.LayerAt_XYZ(ID_PH, points_X(BinaryResources.GetInt(1)), points_Z(BinaryResources.GetInt(1)), StageData, networkBounds, Wall, Section, BinaryResources.GetInt(1) <> 0, PG_model.Sleeves, PG_model)

                    ' Layer indices below GetInt(1) are not used to index networkBounds.Layers.
                    ' The horizontal stress then takes the GetDouble(8) resource value instead of
                    ' sigma_v_eff times Ko.
                    If layer_front >= BinaryResources.GetInt(1) Then
                        sigma_H_eff_at_back(BinaryResources.GetInt(1)) = sigma_v_eff(BinaryResources.GetInt(1)) * networkBounds.Layers(layer_front).Ko
                    Else
                        sigma_H_eff_at_back(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                    End If

                    ' Normal stress on the anchor combines vertical and horizontal effective
                    ' stress projected through AngleRad, divided by the Code11 resource. Each term
                    ' is taken as an absolute value, so no term can be negative.
                    sigma_Normal(BinaryResources.GetInt(1)) = (Abs(sigma_v_eff(BinaryResources.GetInt(1)) * Cos(AngleRad)) + Abs(sigma_H_eff_at_back(BinaryResources.GetInt(1)) * Sin(AngleRad)) + Abs(sigma_H_eff_at_back(BinaryResources.GetInt(1)) * Sin(AngleRad))) / BinaryResources.GetDouble(Code11)
                    Skin_Friction(BinaryResources.GetInt(1)) = sigma_Normal(BinaryResources.GetInt(1)) * Tan(soil_front.FrictionAngle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)) + soil_front.Cohesion / cohesion_factor
                    Segment = Segment & TextDecoder.Decode("", 62980) & CStr(Params.Pressure)

                    ' cohesion_with_Mult and FR_with_Mult multiply the adhesion and friction terms
                    ' at every integrated point. When an option is off, the multiplier takes the
                    ' GetDouble(9) resource value, and only values different from it are written
                    ' to Segment.
                    If Params.Adhesion_Mode = BinaryResources.GetInt(0) Then
                        cohesion_with_Mult = Params.Cmult
                    Else
                        cohesion_with_Mult = BinaryResources.GetDouble(9)
                    End If

                    If Params.UseDFR_mult Then
                        FR_with_Mult = Params.DFRmult
                    Else
                        FR_with_Mult = BinaryResources.GetDouble(9)
                    End If

                    If cohesion_with_Mult <> BinaryResources.GetDouble(9) Then
                        Segment = Segment & TextDecoder.Decode("", 62456) & CStr(Round(cohesion_with_Mult, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 60846)
                    End If

                    If FR_with_Mult <> BinaryResources.GetDouble(9) Then
                        Segment = Segment & TextDecoder.Decode("", 60677) & CStr(Round(FR_with_Mult, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 60846)
                    End If

                    ' IDX is set to the first point so its stresses are recomputed with
                    ' FR_with_Mult and adhesion. This gives the values that the loop's first
                    ' segment pairs with.
                    IDX = BinaryResources.GetInt(1)

                    WaterEL = FlowBoundaryHelpers.Water_EL(ID_PH, Wpress, points_X(IDX), Wall.X, Section.Walls(BinaryResources.GetInt(1)).Stages(ID_PH))
                    Uw = FlowBoundaryHelpers.Water_UatXYZ(ID_PH, Wpress, Wall, StageData, StageData, points_X(IDX), points_Z(IDX), BinaryResources.GetDouble(8), LoadMode, Section.ProjectInfo, Section, Solver, PG_model)

                    If FS_equivalent_boring Then
                        Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(ID_PH, points_X(IDX), Section, networkBounds, Stratigraphy, PG_model)
                    End If

                    sigma_v_eff(IDX) = SurfaceCalculations.SVE(PG_model.Slabs, ID_PH, points_X(IDX), points_Z(IDX), WaterEL, Uw, StageData, networkBounds, Wall, BinaryResources.GetInt(0) <> 0, LoadMode, Stratigraphy, Section, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, CodeSet, BinaryResources.GetInt(0) <> 0, PG_model)

                    Diam(IDX) = Diam(BinaryResources.GetInt(1))

                    soil_back = UnitConversions.SoilAt_XYZ(ID_PH, points_X(IDX), points_Z(IDX), StageData, networkBounds, Wall, Stratigraphy, CodeSet, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, SoilOption, BinaryResources.GetInt(1) <> 0, PG_model.Slabs, PG_model, BinaryResources.GetDouble(8))
                    layer_back = UnitConversions.LayerAt_XYZ(ID_PH, points_X(IDX), points_Z(IDX), StageData, networkBounds, Wall, Section, BinaryResources.GetInt(1) <> 0, PG_model.Sleeves, PG_model)

                    If layer_back >= BinaryResources.GetInt(1) Then
                        sigma_H_eff_at_back(BinaryResources.GetInt(1)) = sigma_v_eff(BinaryResources.GetInt(1)) * networkBounds.Layers(layer_back).Ko
                    Else
                        sigma_H_eff_at_back(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                    End If

                    cohesionBD = BinaryResources.GetDouble(9)
                    ' Adhesion goes through TB_Adhesion only for cohesion above GetDouble(8) in
                    ' the GetInt(0) adhesion mode; otherwise cohesionBD stays at GetDouble(9).
                    ' TB_Adhesion receives the cohesion already divided by cohesion_factor.
                    If soil_back.Cohesion > BinaryResources.GetDouble(8) AndAlso Params.Adhesion_Mode = BinaryResources.GetInt(0) Then
                        cohesionBD = Params.TB_Adhesion(Params, soil_back.Cohesion / cohesion_factor)
                    End If

                    sigma_Normal(IDX) = (Abs(sigma_v_eff(IDX) * Cos(AngleRad)) + Abs(sigma_H_eff_at_back(IDX) * Sin(AngleRad)) + Abs(sigma_H_eff_at_back(IDX) * Sin(AngleRad))) / BinaryResources.GetDouble(Code11)
                    Skin_Friction(IDX) = FR_with_Mult * sigma_Normal(IDX) * Tan(soil_back.FrictionAngle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90))
                    ' Adhesion is the soil cohesion scaled three ways: by cohesionBD, by
                    ' cohesion_with_Mult and by one over cohesion_factor.
                    TB_Adhes(IDX) = cohesionBD * cohesion_with_Mult * soil_back.Cohesion / cohesion_factor

                    ' Each pass places point IDX at IDX*dz along the axis from the first point.
                    ' With dz 0.5 and IDX 3 it lies 1.5 along, so its X is reduced by
                    ' 1.5*Cos(AngleRad).
                    For IDX = BinaryResources.GetInt(0) To nsteps Step BinaryResources.GetInt(0)
                        points_X(IDX) = points_X(BinaryResources.GetInt(1)) - dz * Cos(AngleRad) * IDX
                        points_Z(IDX) = points_Z(BinaryResources.GetInt(1)) - dz * Sin(AngleRad) * IDX

                        WaterEL = FlowBoundaryHelpers.Water_EL(ID_PH, Wpress, points_X(IDX), Wall.X, Section.Walls(BinaryResources.GetInt(1)).Stages(ID_PH))
                        Uw = FlowBoundaryHelpers.Water_UatXYZ(ID_PH, Wpress, Wall, StageData, StageData, points_X(IDX), points_Z(IDX), BinaryResources.GetDouble(8), LoadMode, Section.ProjectInfo, Section, Solver, PG_model)

                        If FS_equivalent_boring Then
                            Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(ID_PH, points_X(IDX), Section, networkBounds, Stratigraphy, PG_model)
                        End If

                        sigma_v_eff(IDX) = SurfaceCalculations.SVE(PG_model.Slabs, ID_PH, points_X(IDX), points_Z(IDX), WaterEL, Uw, StageData, networkBounds, Wall, BinaryResources.GetInt(0) <> 0, LoadMode, Stratigraphy, Section, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, PG_model)

                        Diam(IDX) = Diam(BinaryResources.GetInt(1))

                        soil_back = UnitConversions.SoilAt_XYZ(ID_PH, points_X(IDX), points_Z(IDX), StageData, networkBounds, Wall, Stratigraphy, CodeSet, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, SoilOption, BinaryResources.GetInt(1) <> 0, PG_model.Slabs, PG_model, BinaryResources.GetDouble(8))
                        layer_back = UnitConversions.LayerAt_XYZ(ID_PH, points_X(IDX), points_Z(IDX), StageData, networkBounds, Wall, Section, BinaryResources.GetInt(1) <> 0, PG_model.Sleeves, PG_model)

                        If layer_back >= BinaryResources.GetInt(1) Then
                            sigma_H_eff_at_back(IDX) = sigma_v_eff(IDX) * networkBounds.Layers(layer_back).Ko
                        Else
                            sigma_H_eff_at_back(IDX) = BinaryResources.GetDouble(8)
                        End If

                        cohesionBD = BinaryResources.GetDouble(9)
                        If soil_back.Cohesion > BinaryResources.GetDouble(8) AndAlso Params.Adhesion_Mode = BinaryResources.GetInt(0) Then
                            cohesionBD = Params.TB_Adhesion(Params, soil_back.Cohesion / cohesion_factor)
                        End If

                        sigma_Normal(IDX) = (Abs(sigma_v_eff(IDX) * Cos(AngleRad)) + Abs(sigma_H_eff_at_back(IDX) * Sin(AngleRad)) + Abs(sigma_H_eff_at_back(IDX) * Sin(AngleRad))) / BinaryResources.GetDouble(Code11)
                        Skin_Friction(IDX) = FR_with_Mult * sigma_Normal(IDX) * Tan(soil_back.FrictionAngle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90))
                        TB_Adhes(IDX) = cohesionBD * cohesion_with_Mult * soil_back.Cohesion / cohesion_factor

                        ' Each segment adds dz times the sum, over its two end points, of
                        ' (friction plus adhesion) times diameter, scaled by Code10 over Code11.
                        ' Entry IDX - GetInt(0) must already be filled, either by an earlier pass
                        ' or by the steps before the loop.
                        CAPG += BinaryResources.GetDouble(Code10) * dz * ((Skin_Friction(IDX - BinaryResources.GetInt(0)) + TB_Adhes(IDX - BinaryResources.GetInt(0))) * Diam(IDX - BinaryResources.GetInt(0)) + (Skin_Friction(IDX) + TB_Adhes(IDX)) * Diam(IDX)) / BinaryResources.GetDouble(Code11)
                    Next
                End If

            ElseIf UseAdvancedSoil Then

                ' Advanced path: no water or stress calculation is done, and each point's value
                ' comes from the soil's Bond alone.
                Segment = Segment & TextDecoder.Decode("Advanced Soil_Pressure", 63020)
                points_X(BinaryResources.GetInt(1)) = Supp.BaseOffset - Supp.Lfree * Cos(AngleRad)
                points_Z(BinaryResources.GetInt(1)) = Supp.Elevation - Supp.Lfree * Sin(AngleRad)

                Diam(BinaryResources.GetInt(1)) = Params.Dfix / Section.ProjectInfo.z
                dz = Supp.Lfix / nsteps

                If FS_equivalent_boring Then
                    Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(ID_PH, points_X(BinaryResources.GetInt(1)), Section, networkBounds, Stratigraphy, PG_model)
                End If

                soil_front = UnitConversions.SoilAt_XYZ(ID_PH, points_X(BinaryResources.GetInt(1)), points_Z(BinaryResources.GetInt(1)), StageData, networkBounds, Wall, Stratigraphy, CodeSet, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, SoilOption, BinaryResources.GetInt(1) <> 0, PG_model.Slabs, PG_model, BinaryResources.GetDouble(8))
                layer_front = UnitConversions.LayerAt_XYZ(ID_PH, points_X(BinaryResources.GetInt(1)), points_Z(BinaryResources.GetInt(1)), StageData, networkBounds, Wall, Section, BinaryResources.GetInt(1) <> 0, PG_model.Sleeves, PG_model)
                ' Outside the layer list, the bond falls back to the GetDouble(8) value.
                If layer_front >= BinaryResources.GetInt(1) Then
                    Skin_Friction(BinaryResources.GetInt(1)) = soil_front.Bond
                Else
                    Skin_Friction(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                End If

                ' The first point's soil and layer are looked up again so its bond sits in
                ' Skin_Friction at the index the loop pairs with first.
                IDX = BinaryResources.GetInt(1)

                Diam(IDX) = Diam(BinaryResources.GetInt(1))
                If FS_equivalent_boring Then
                    Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(ID_PH, points_X(IDX), Section, networkBounds, Stratigraphy, PG_model)
                End If
                soil_back = UnitConversions.SoilAt_XYZ(ID_PH, points_X(IDX), points_Z(IDX), StageData, networkBounds, Wall, Stratigraphy, CodeSet, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, SoilOption, BinaryResources.GetInt(1) <> 0, PG_model.Slabs, PG_model, BinaryResources.GetDouble(8))
                layer_back = UnitConversions.LayerAt_XYZ(ID_PH, points_X(IDX), points_Z(IDX), StageData, networkBounds, Wall, Section, BinaryResources.GetInt(1) <> 0, PG_model.Sleeves, PG_model)
                If layer_back >= BinaryResources.GetInt(1) Then
                    Skin_Friction(IDX) = soil_back.Bond
                Else
                    Skin_Friction(IDX) = BinaryResources.GetDouble(8)
                End If

                ' CAPG is reset here, so the sum starts from a known value before accumulation.
                CAPG = BinaryResources.GetDouble(8)
                For IDX = BinaryResources.GetInt(0) To nsteps Step BinaryResources.GetInt(0)

                    points_X(IDX) = points_X(BinaryResources.GetInt(1)) - dz * Cos(AngleRad) * IDX
                    points_Z(IDX) = points_Z(BinaryResources.GetInt(1)) - dz * Sin(AngleRad) * IDX

                    Diam(IDX) = Diam(BinaryResources.GetInt(1))
                    If FS_equivalent_boring Then
                        Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(ID_PH, points_X(IDX), Section, networkBounds, Stratigraphy, PG_model)
                    End If
                    soil_back = UnitConversions.SoilAt_XYZ(ID_PH, points_X(IDX), points_Z(IDX), StageData, networkBounds, Wall, Stratigraphy, CodeSet, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, SoilOption, BinaryResources.GetInt(1) <> 0, PG_model.Slabs, PG_model, BinaryResources.GetDouble(8))
                    layer_back = UnitConversions.LayerAt_XYZ(ID_PH, points_X(IDX), points_Z(IDX), StageData, networkBounds, Wall, Section, BinaryResources.GetInt(1) <> 0, PG_model.Sleeves, PG_model)
                    If layer_back >= BinaryResources.GetInt(1) Then
                        Skin_Friction(IDX) = soil_back.Bond
                        ' A Params.Type of GetInt(2) or GetInt(15) replaces Bond with
                        ' BondConcreteWalls. Points outside the layer list still get the fallback
                        ' value.
                        If Params.Type = BinaryResources.GetInt(2) Or Params.Type = BinaryResources.GetInt(15) Then
                            Skin_Friction(IDX) = soil_back.BondConcreteWalls
                        End If
                    Else
                        Skin_Friction(IDX) = BinaryResources.GetDouble(8)
                    End If

                    ' Same end-point pairing as the Type 0 loop, but with bond only and no
                    ' adhesion term.
                    CAPG += BinaryResources.GetDouble(Code10) * dz * (Skin_Friction(IDX - BinaryResources.GetInt(0)) * Diam(IDX - BinaryResources.GetInt(0)) + Skin_Friction(IDX) * Diam(IDX)) / BinaryResources.GetDouble(Code11)
                Next

                ' length_factor is applied once to the whole sum rather than per segment.
                CAPG *= length_factor
            End If

            Return CAPG
        End Function

        ''' <summary>
        ''' Picks an adhesion factor for a cohesion from the mode in Params.Adhesion_Mode; Params,
        ''' not the instance, supplies every value read here. A mode with no Case returns the
        ''' GetDouble(9) starting value.
        ''' </summary>
        Public Function TB_Adhesion(ByRef Params As Tieback, ByVal cohesion As Double) As Double
            Dim Adh As Double = BinaryResources.GetDouble(9)
            Dim mode As Integer = Params.Adhesion_Mode

            Select Case mode
                Case 0
                    ' Piecewise linear in cohesion: AdhesionAtLimit1 up to Clim1, AdhesionAtLimit2
                    ' from Clim2, and a straight line between. With the constructor defaults
                    ' (Clim1 1, Clim2 2, limits 0.8 and 0.5), cohesion 1.5 gives 0.8 + 0.5 × (0.5
                    ' − 0.8) / 1 = 0.65. The strict inequalities keep the middle formula from
                    ' running when Clim1 equals Clim2.
                    If cohesion <= Params.Clim1 Then
                        Adh = Params.AdhesionAtLimit1
                    End If
                    If cohesion > Params.Clim1 And cohesion < Params.Clim2 Then
                        Adh = Params.AdhesionAtLimit1 + (cohesion - Params.Clim1) * (Params.AdhesionAtLimit2 - Params.AdhesionAtLimit1) / (Params.Clim2 - Params.Clim1)
                    End If
                    If cohesion >= Params.Clim2 Then
                        Adh = Params.AdhesionAtLimit2
                    End If
                Case 1
                    Adh = Params.Cmult
                Case 2
                    ' The factor falls as cohesion rises (reference divided by cohesion), then is
                    ' capped by Min at GetDouble(43) and floored by Max at GetDouble(1). Max runs
                    ' last, so it wins if the bounds cross. Cohesion not above GetDouble(8) skips
                    ' this and keeps the starting value.
                    If cohesion > BinaryResources.GetDouble(8) Then
                        Dim reference As Double = BinaryResources.GetDouble(974)
                        ' The reference depends on the unit system. GetInt(3) uses a fixed value,
                        ' and higher systems scale that value by the ratio of two MaterialTable
                        ' SectionModulus entries.
                        If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(3) Then
                            reference = BinaryResources.GetDouble(2733)
                        End If
                        If CountryLookup.GeneralInfo().UnitSystem > BinaryResources.GetInt(3) Then
                            reference = BinaryResources.GetDouble(2733) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                        End If
                        Adh = reference / cohesion
                        Adh = Min(Adh, BinaryResources.GetDouble(43))
                        Adh = Max(Adh, BinaryResources.GetDouble(1))
                    End If
                Case 3
                    Dim fhwa As New FhwaPileCapacity.FhwaCalculator()
                    Adh = fhwa.FHWA_adhesion_alpha(cohesion, CountryLookup.Project3D.GeneralInfo)
                ' Mode 4 and the mode given by GetInt(23) both use PileCapacity's alpha. Both
                ' calculators also read the project's GeneralInfo along with the cohesion.
                Case 4, BinaryResources.GetInt(23)
                    Dim pile As New PileCapacityMethods.PileCapacity()
                    Adh = pile.FHWA_adhesion_alpha(cohesion, CountryLookup.Project3D.GeneralInfo)
            End Select

            Return Adh
        End Function

    End Class
End Module
