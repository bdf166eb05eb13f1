''' <summary>
''' Builds the earth-pressure loading for one wall at one analysis stage, and spreads strip, line
''' and footing loads onto the solver's surcharge arrays. SetEarthPressures first sets the active
''' factors and the wall springs. It then uses a factored active pressure when the support count is
''' at or below a threshold, and an apparent pressure otherwise; both paths use the largest
''' stiffness factor from the wall and its active anchors' walls, and both write report lines to a
''' FractionBuilder. FindMaxElevationWithinInfluenceLine intersects an influence line with the
''' ground surface to find how far back and how high loads count. SetInflunceZoneAsSlidingSurface
''' turns that result into a one-slice SlopeAnalysis, the load routines measure their load inside
''' that slice, and SetWMATAsurcharge adds the resulting pressure profile into SurchargeK and
''' SurchargeL. Every member is Shared and every argument is ByRef, so results return through the
''' arguments rather than through fields.
''' </summary>
Module EarthPressureModule
    ''' <summary>
    ''' Holds only constants and Shared members, so it keeps no state between calls; each routine
    ''' reads and writes through its ByRef arguments, which lets a callee reassign the caller's
    ''' variables.
    ''' </summary>
    Public Class EarthPressureCalculator
        Public Const NoWall As Integer = 0
        Public Const SingleStage As Integer = 1
        Public Const DoubleStage As Integer = 2
        Public Const MultiStage As Integer = 3

        ''' <summary>
        ''' Set pressure multiplier and soil pressure
        ''' </summary>
        ''' <param name="targetState_Value">Target analysis stage</param>
        ''' <param name="SelectedWindex">The wall index</param>
        ''' <remarks></remarks>
        Public Shared Sub SetEarthPressures(ByRef targetState_Value As Integer,
                                            ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                            ByRef SelectedW As SummaryTableBuilder.DesignSection,
                                            ByRef SelectedWindex As Integer,
                                            ByRef ListOfWalls As StageListHelpers.StageSettings,
                                            ByRef WMATAsoil_surcharge As FormulaFormatting.FractionBuilder,
                                            ByRef Walls() As WallDesign.Wall,
                                            ByRef Active_Pressures_Set As Integer,
                                            ByRef AllSoilSprings As List(Of EarthPressure.SoilLayer2),
                                            ByRef MyKaMultFactor As WallAnalysis.RetainingWall,
                                            ByRef MESmanager As CountryLookup.ProjectModel)

            ' Runs four steps in order: collect the supports at the wall for the stage, set the
            ' active factors, adjust the wall springs, then apply one pressure model. Only the
            ' count of this list is used afterwards, and it decides which model runs.
            Dim listOfSupports = New List(Of Integer)
            listOfSupports = SelectedW.ListOfSupportsAtWall(SelectedWindex, targetState_Value, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
            Dim SupportCount As Integer = listOfSupports.Count

            'Set Active Pressure Factors
            SoilSpringSetup.Drive_Ka(targetState_Value, MydeltaM1, Active_Pressures_Set)
            'Set Passive Pressure Factors
            SoilSpringSetup.MODIFY_WALLsprings_ChangeKa(SelectedWindex,
                                            MydeltaM1,
                                            targetState_Value,
                                            SelectedW.SoilChanges,
                                            ListOfWalls,
                                            SelectedW.ProjectInfo.UnitSystem,
                                            AllSoilSprings,
                                            SelectedW.ProjectInfo,
                                            BinaryResources.GetInt(1) <> 0,
                                            MyKaMultFactor,
                                            BinaryResources.GetDouble(9))

            ' A support count at or below the GetInt(0) threshold takes the factored active route,
            ' which only scales the active pressures by the stiffness factor. Any larger count
            ' takes the apparent route, which also builds an envelope and compares it with a
            ' surcharge pressure. Both routes run after Drive_Ka and MODIFY_WALLsprings_ChangeKa,
            ' so the factors they scale are already in place.
            If SupportCount <= BinaryResources.GetInt(0) Then
                '=======================================================================================
                'Get Active Pressures with Ka Mult.
                SetActiveWithFactorPressures(targetState_Value,
                                            MydeltaM1,
                                            SelectedW,
                                            SelectedWindex,
                                            ListOfWalls,
                                            WMATAsoil_surcharge,
                                            Walls,
                                            Active_Pressures_Set)
            Else
                '=======================================================================================
                'Get Apparent Pressures with Ka Mult.
                SetApparentPressures(targetState_Value,
                                     MydeltaM1,
                                     SelectedW,
                                     SelectedWindex,
                                     ListOfWalls,
                                     WMATAsoil_surcharge,
                                     Walls,
                                     Active_Pressures_Set,
                                     MyKaMultFactor,
                                     MESmanager)
            End If

        End Sub
        ''' <summary>
        ''' Factored active route: finds the stiffness factor for the wall and stage, writes a short
        ''' report block with the wall name and the rounded factor, then has Drive_KaMult scale the
        ''' active pressures of Active_Pressures_Set. Rounding affects only the report text;
        ''' Drive_KaMult receives the unrounded factor.
        ''' </summary>
        Public Shared Sub SetActiveWithFactorPressures(ByRef targetState_Value As Integer,
                                         ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                         ByRef SelectedW As SummaryTableBuilder.DesignSection,
                                         ByRef SelectedWindex As Integer,
                                         ByRef ListOfWalls As StageListHelpers.StageSettings,
                                         ByRef WMATAsoil_surcharge As FormulaFormatting.FractionBuilder,
                                         ByRef Walls() As WallDesign.Wall,
                                         ByRef Active_Pressures_Set As Integer)

            ' Argument order matters: ReturnStiffnessFactor takes the wall index second and the
            ' stage third, even though its parameters are named WorkStageIndex and wsIndex.
            Dim StiffnessFactor As Double = ReturnStiffnessFactor(SelectedW, SelectedWindex, targetState_Value, Walls)
            '======================================================================================
            WMATAsoil_surcharge.Add_SimpleText(TextDecoder.Decode("", 62129))
            ' The report heading carries the stage settings' Name, so the printed block can be
            ' traced to the stage it was built for.
            WMATAsoil_surcharge.Add_SimpleText(TextDecoder.Decode("", 60437) & ListOfWalls.Name)
            WMATAsoil_surcharge.Add_SimpleEqual(TextDecoder.Decode("", 61438), "", CStr(System.Math.Round(StiffnessFactor, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62129))
            ' The same factor is printed three times, rounded to two different resource-defined
            ' digit counts; editing these lines changes only the report, never the value passed to
            ' the solver.
            WMATAsoil_surcharge.Add_SimpleText(TextDecoder.Decode("", 58540) & CStr(System.Math.Round(StiffnessFactor, BinaryResources.GetInt(2))))
            WMATAsoil_surcharge.Add_SimpleEqual(TextDecoder.Decode("", 60024), "", CStr(System.Math.Round(StiffnessFactor, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62129))
            '======================================================================================
            SoilSpringSetup.Drive_KaMult(targetState_Value, MydeltaM1, Active_Pressures_Set, StiffnessFactor)

        End Sub
        ''' <summary>
        ''' Apparent route entry point: resolves the stiffness factor from the design section and
        ''' the wall array, then hands the stage settings, project info and factor to
        ''' SetApparentPressuresBase. A caller that already has the factor can call the base method
        ''' directly.
        ''' </summary>
        Public Shared Sub SetApparentPressures(ByRef targetState_Value As Integer,
                            ByRef MydeltaM1 As WallAnalysis.WallSolver,
                            ByRef SelectedW As SummaryTableBuilder.DesignSection,
                            ByRef SelectedWindex As Integer,
                            ByRef ListOfWalls As StageListHelpers.StageSettings,
                            ByRef WMATAsoil_surcharge As FormulaFormatting.FractionBuilder,
                            ByRef Walls() As WallDesign.Wall,
                            ByRef Active_Pressures_Set As Integer,
                            ByRef MyKaMultFactor As WallAnalysis.RetainingWall,
                            ByRef MESmanager As CountryLookup.ProjectModel)

            Dim StiffnessFactor As Double = ReturnStiffnessFactor(SelectedW, SelectedWindex, targetState_Value, Walls)
            ' SelectedW.ProjectInfo is the source of the unit system and the Grade and Panel unit
            ' labels that the base method uses.
            SetApparentPressuresBase(targetState_Value, MydeltaM1, ListOfWalls, WMATAsoil_surcharge, SelectedW.ProjectInfo, StiffnessFactor, Active_Pressures_Set, MyKaMultFactor, MESmanager)

        End Sub
        ''' <summary>
        ''' Builds the apparent earth pressure for one stage. It reports stage values, sets the
        ''' excavation levels and indexes, scales the active pressures by the stiffness factor and
        ''' integrates them into one force, and turns that force into an average pressure over an
        ''' effective height. It then compares that pressure with a surcharge pressure derived from
        ''' the influence-line height, keeps the larger, and places the distribution through
        ''' Drive_PlaceTrapezoidalPressures. KaMultFactor is a RetainingWall, so the influence-line
        ''' search uses the design-section ground and excavation levels rather than the solver's
        ''' surface.
        ''' </summary>
        Public Shared Sub SetApparentPressuresBase(ByRef targetState_Value As Integer,
                     ByRef MydeltaM1 As WallAnalysis.WallSolver,
                     ByRef ListOfWalls As StageListHelpers.StageSettings,
                     ByRef WMATAsoil_surcharge As FormulaFormatting.FractionBuilder,
                     ByRef inProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef stiffnessFactor As Double, ByRef activePressureSet As Integer, ByRef KaMultFactor As WallAnalysis.RetainingWall, ByRef MESmanager As CountryLookup.ProjectModel)

            Dim Aph_MAX_X10, HMAX_X10 As Double
            Dim ExcLevel1_X10, ExcLevel2_X10 As Double
            Dim LEVEL_EL_etaBarrier_myActive, phimob_X10, Temp_Klim_etaBarrier_Active As Double
            ' InfluenceHeight_X10 and InfluenceDist_X10 are filled by
            ' FindMaxElevationWithinInfluenceLine through its ByRef HMAX_X10 and Aph_MAX_X10
            ' parameters, in that order.
            Dim InfluenceHeight_X10, InfluenceDist_X10 As Double
            ' j_GW and j_WL start at the GetInt(1) index. j_WL selects the row read from the
            ' solver's result arrays just below, and both indexes are passed on to the
            ' excavation-level, integration and trapezoid routines.
            Dim j_GW As Integer = BinaryResources.GetInt(1)
            Dim j_WL As Integer = BinaryResources.GetInt(1)
            Dim Y_etaBarrier_myActive As Double

            ' Pressure sets at or below GetInt(1) read AtRestV and higher sets read ResultsRa.
            ' This value appears only in the report and does not feed the pressure calculation.
            If activePressureSet <= BinaryResources.GetInt(1) Then
                Y_etaBarrier_myActive = MydeltaM1.AtRestV(j_WL, targetState_Value)
            Else
                Y_etaBarrier_myActive = MydeltaM1.ResultsRa(j_WL, targetState_Value)
            End If

            Dim deltah_X10 As Double
            ' The same split as above, for deltah_X10: AtRestT for low sets and AtRestU for higher
            ' ones. The two Case ranges cover every integer, so deltah_X10 is always assigned, and
            ' like the value above it is only reported.
            Select Case activePressureSet
                Case Is <= BinaryResources.GetInt(1)
                    deltah_X10 = MydeltaM1.AtRestT(j_WL, targetState_Value)
                Case Is > BinaryResources.GetInt(1)
                    deltah_X10 = MydeltaM1.AtRestU(j_WL, targetState_Value)
            End Select

            '=========================================================================================
            WMATAsoil_surcharge.Add_SimpleText(TextDecoder.Decode("", 62854))
            WMATAsoil_surcharge.Add_SimpleText(TextDecoder.Decode("", 59910) & ListOfWalls.Name)
            WMATAsoil_surcharge.Add_SimpleText(TextDecoder.Decode("", 62299) & System.Math.Round(LEVEL_EL_etaBarrier_myActive, BinaryResources.GetInt(2)) &
                                               TextDecoder.Decode("", 57987) & System.Math.Round(ExcLevel2_X10, BinaryResources.GetInt(2)) &
                                               TextDecoder.Decode("", 59081) & System.Math.Round(ExcLevel1_X10, BinaryResources.GetInt(2)))
            ' The unit suffix is built from the project's Grade text, so the displayed numbers
            ' carry whatever unit label that project uses.
            WMATAsoil_surcharge.Add_SimpleEqual(TextDecoder.Decode("", 60260) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59578), CStr(System.Math.Round(deltah_X10, BinaryResources.GetInt(2))), inProjectInfo.Grade & TextDecoder.Decode("", 61868))
            WMATAsoil_surcharge.Add_SimpleEqual(TextDecoder.Decode("", 58535) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58390), CStr(System.Math.Round(Y_etaBarrier_myActive, BinaryResources.GetInt(2))), inProjectInfo.Grade & TextDecoder.Decode("", 61868))
            ' Reports the stiffness factor at GetInt(3) digits; the value used below stays
            ' unrounded.
            WMATAsoil_surcharge.Add_SimpleEqual(TextDecoder.Decode("", 60234), "", CStr(System.Math.Round(stiffnessFactor, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62854))
            '========================================================================================================
            SoilSpringSetup.SetExcavationLevelsAndIndexes(ListOfWalls,
                                          MydeltaM1,
                                          ExcLevel1_X10,
                                          ExcLevel2_X10,
                                          LEVEL_EL_etaBarrier_myActive,
                                          activePressureSet,
                                          j_GW,
                                          j_WL)
            '================================================================================================
            'Get Active Pressures with Ka Mult.
            Aph_MAX_X10 = BinaryResources.GetDouble(82) * LEVEL_EL_etaBarrier_myActive
            ' Aph_MAX_X10 and HMAX_X10 both get the same multiple GetDouble(82) of
            ' LEVEL_EL_etaBarrier_myActive and keep it to the end, because the influence-line
            ' search below writes to InfluenceHeight_X10 and InfluenceDist_X10 instead.
            ' LEVEL_EL_etaBarrier_myActive is assigned nowhere else in this method, so any
            ' non-zero value it holds comes from SetExcavationLevelsAndIndexes.
            HMAX_X10 = BinaryResources.GetDouble(82) * LEVEL_EL_etaBarrier_myActive
            ' Applies the stiffness factor to this set's active pressures in the solver, in the
            ' same way the factored active route does, before the integration below.
            SoilSpringSetup.Drive_KaMult(targetState_Value, MydeltaM1, activePressureSet, stiffnessFactor)
            ' Integrates the active pressures of activePressureSet at row j_WL for this stage and
            ' multiplies the result by the stiffness factor. This gives the force that the
            ' apparent pressure has to carry.
            Temp_Klim_etaBarrier_Active = SoilSpringSetup.Integrate_ActivePressures(MydeltaM1, targetState_Value, BinaryResources.GetInt(1), j_WL, activePressureSet) * stiffnessFactor

            ' Spreads that force over an effective height. With c = GetDouble(11) and k =
            ' GetDouble(82), the denominator c*LEVEL − Aph_MAX − HMAX equals LEVEL*(c − 2k), so
            ' the pressure is F / (LEVEL*(1 − 2k/c)). If the force were 120 and that effective
            ' height came to 8, the pressure would be 15.
            Dim ApparentPressure As Double = BinaryResources.GetDouble(11) * Temp_Klim_etaBarrier_Active / (BinaryResources.GetDouble(11) * LEVEL_EL_etaBarrier_myActive - Aph_MAX_X10 - HMAX_X10)
            Dim B_X10_StripAxis_SurchargeFactor As Double
            ' Reports the apparent pressure as a fraction whose terms include the rounded
            ' stiffness factor. The shown result is rounded, but the unrounded ApparentPressure
            ' continues into the surcharge comparison.
            WMATAsoil_surcharge.Add_TwoParameterFraction(TextDecoder.Decode("", 59827),
                                                         TextDecoder.Decode("", 60536),
                                                         TextDecoder.Decode("", 60571) & System.Math.Round(stiffnessFactor, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62154),
                                                         TextDecoder.Decode("", 63085),
                                                         TextDecoder.Decode("", 61826),
                                                         "",
                                                         CStr(System.Math.Round(ApparentPressure, BinaryResources.GetInt(2))),
                                                         inProjectInfo.Grade)
            ' Passing KaMultFactor, a RetainingWall, selects the RetainingWall overload. Its
            ' outputs are InfluenceHeight_X10 (ground minus excavation level, recomputed when the
            ' surface is not horizontal) and InfluenceDist_X10 (the X where the influence line
            ' meets the surface). Its return is the ground elevation used, kept as phimob_X10 for
            ' the report only.
            phimob_X10 = FindMaxElevationWithinInfluenceLine(targetState_Value, ListOfWalls, KaMultFactor, activePressureSet, inProjectInfo, InfluenceHeight_X10, InfluenceDist_X10, MESmanager)
            WMATAsoil_surcharge.Add_SimpleEqual(TextDecoder.Decode("", 58028), TextDecoder.Decode("", 62339), CStr(System.Math.Round(phimob_X10, BinaryResources.GetInt(2))), inProjectInfo.Panel)
            WMATAsoil_surcharge.Add_SimpleEqual(TextDecoder.Decode("", 59722), TextDecoder.Decode("", 59472), CStr(System.Math.Round(InfluenceHeight_X10, BinaryResources.GetInt(2))), inProjectInfo.Panel)
            ' The default surcharge coefficient is GetDouble(288), and a stiffness factor above
            ' GetDouble(1681) switches it to GetDouble(327).
            B_X10_StripAxis_SurchargeFactor = BinaryResources.GetDouble(288)
            If stiffnessFactor > BinaryResources.GetDouble(1681) Then
                B_X10_StripAxis_SurchargeFactor = BinaryResources.GetDouble(327)
            End If
            ' The equation type overrides the stiffness-based choice when it matches GetInt(15) or
            ' GetInt(16), so for those two types the stiffness factor has no effect on the
            ' coefficient. Any other type keeps the choice made above.
            Select Case ListOfWalls.EquationSettings.Type
                Case BinaryResources.GetInt(15)
                    B_X10_StripAxis_SurchargeFactor = BinaryResources.GetDouble(288)
                Case BinaryResources.GetInt(16)
                    B_X10_StripAxis_SurchargeFactor = BinaryResources.GetDouble(327)
            End Select
            ' The coefficient is printed before it is divided by GetDouble(86) and unit-converted,
            ' so this line shows the raw resource value. MaxSurPressure uses the scaled value,
            ' which the next report line shows with GetInt(15) digits.
            WMATAsoil_surcharge.Add_SimpleEqual(TextDecoder.Decode("", 60580), TextDecoder.Decode("", 61094), B_X10_StripAxis_SurchargeFactor & TextDecoder.Decode("", 61832), TextDecoder.Decode("", 62884))
            B_X10_StripAxis_SurchargeFactor /= BinaryResources.GetDouble(86)

            ' For any unit system other than GetInt(0), the coefficient is multiplied by
            ' SectionModulus / L of a converter between material table entry GetInt(1) and the
            ' entry at UnitSystem − GetInt(0). The base system skips the conversion.
            If inProjectInfo.UnitSystem <> BinaryResources.GetInt(0) Then
                Dim MySupUnitConverter As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(inProjectInfo.UnitSystem - BinaryResources.GetInt(0)))
                B_X10_StripAxis_SurchargeFactor *= MySupUnitConverter.SectionModulus / MySupUnitConverter.L
            End If
            ' The surcharge pressure is proportional to the influence height from the search
            ' above, so doubling InfluenceHeight_X10 doubles MaxSurPressure.
            Dim MaxSurPressure As Double = B_X10_StripAxis_SurchargeFactor * InfluenceHeight_X10
            WMATAsoil_surcharge.Add_TwoParameterMultiply(TextDecoder.Decode("", 59479),
                                                         TextDecoder.Decode("", 61094),
                                                         CStr(System.Math.Round(B_X10_StripAxis_SurchargeFactor, BinaryResources.GetInt(15))),
                                                         "",
                                                         TextDecoder.Decode("", 59499),
                                                         TextDecoder.Decode("", 59472),
                                                         CStr(System.Math.Round(MaxSurPressure, BinaryResources.GetInt(2))),
                                                         inProjectInfo.Grade)

            'Beta limit CHECK
            If MaxSurPressure > ApparentPressure Then
                ' Only raises ApparentPressure; a surcharge pressure at or below it leaves the
                ' soil-based value as it is.
                ApparentPressure = System.Math.Max(ApparentPressure, MaxSurPressure)
            End If

            ' Final step and the only one that uses the compared pressure. It places the
            ' distribution for this set and stage using the index rows j_GW and j_WL, the level
            ' LEVEL_EL_etaBarrier_myActive and the two GetDouble(82)-scaled heights.
            SoilSpringSetup.Drive_PlaceTrapezoidalPressures(targetState_Value,
                                            activePressureSet,
                                            MydeltaM1,
                                            j_GW,
                                            j_WL,
                                            LEVEL_EL_etaBarrier_myActive,
                                            Aph_MAX_X10,
                                            HMAX_X10,
                                            ApparentPressure)

        End Sub
        ''' <summary>
        ''' Returns the largest stiffness factor that applies to a wall at a stage, starting from
        ''' the base GetDouble(50). The second argument indexes the wall within the design section
        ''' and the third the stage. When the stage's fa flag is set, the wall's own type factor
        ''' counts. Each anchor that is active at that stage and attached to this wall adds the type
        ''' factor of the wall it references. Because every update goes through Math.Max, the result
        ''' never falls below the base. The function has no As clause, so it returns Object, which
        ''' the callers convert on assignment to Double.
        ''' </summary>
        Public Shared Function ReturnStiffnessFactor(ByRef ListOfWalls As SummaryTableBuilder.DesignSection, ByRef WorkStageIndex As Integer, ByRef wsIndex As Integer, ByRef Walls() As WallDesign.Wall)
            Dim myStiffnessFactor As Double = BinaryResources.GetDouble(50)
            If ListOfWalls.Walls(WorkStageIndex).Stages(wsIndex).fa Then
                ' MyWallIndex maps the section's wall position to an index into the Walls array
                ' passed in, so the two collections need not share an order.
                myStiffnessFactor = System.Math.Max(myStiffnessFactor, ReturnStiffnessFactor(Walls(ListOfWalls.MyWallIndex(WorkStageIndex))))
            End If
            ' A missing anchor collection is skipped, which leaves only the base factor and the
            ' wall's own type factor.
            If ListOfWalls.Anchors IsNot Nothing Then
                For ii = BinaryResources.GetInt(1) To ListOfWalls.Anchors.Count - BinaryResources.GetInt(0)
                    If ListOfWalls.Anchors(ii).IsActive(wsIndex) And ListOfWalls.Anchors(ii).WallIndex = WorkStageIndex Then
                        ' Clamps the stage to the last entry of WallProperty along dimension
                        ' GetInt(1). If that bound is 2 and the stage is 5, entry 2 is read, so
                        ' stages beyond the defined ones reuse the last anchor wall property.
                        Dim i1 As Integer = Math.Min(wsIndex, ListOfWalls.Anchors(ii).WallProperty.GetUpperBound(BinaryResources.GetInt(1)))
                        ' The stored entry is used directly as an index into Walls, so it must be
                        ' a valid index into that array.
                        Dim WallWIndex As Integer = ListOfWalls.Anchors(ii).WallProperty(i1)
                        myStiffnessFactor = System.Math.Max(myStiffnessFactor, ReturnStiffnessFactor(Walls(WallWIndex)))
                    End If
                Next
            End If

            Return myStiffnessFactor
        End Function
        ''' <summary>
        ''' Type-based factor of one wall: GetDouble(83) when WallType equals any of the four listed
        ''' resource codes, otherwise the same base GetDouble(50). An unlisted type therefore never
        ''' raises the maximum in the overload above.
        ''' </summary>
        Public Shared Function ReturnStiffnessFactor(ByRef SelectedW As WallDesign.Wall) As Double
            Dim myStiffnessFactor As Double = BinaryResources.GetDouble(50)
            If SelectedW.WallType = BinaryResources.GetInt(3) Or
                SelectedW.WallType = BinaryResources.GetInt(2) Or
                SelectedW.WallType = BinaryResources.GetInt(15) Or
                SelectedW.WallType = BinaryResources.GetInt(16) Then

                myStiffnessFactor = BinaryResources.GetDouble(83)
            End If
            Return myStiffnessFactor
        End Function
        ''' <summary>
        ''' Finds where the influence line from the wall meets the ground surface and how high that
        ''' surface stands, using the solver's wall X and the surface read without walls. HMAX_X10
        ''' receives the height from base to surface, Aph_MAX_X10 receives the X of the
        ''' intersection, and the return value is the surface elevation used. LevelSet at or below
        ''' GetInt(1) takes the 'GS' branches and larger values the 'WL' branches. A single-stage
        ''' surface whose rounded angle equals GetDouble(8) takes the horizontal branch; any other
        ''' surface takes the general branch, which also recomputes the elevation and HMAX_X10.
        ''' </summary>
        Public Shared Function FindMaxElevationWithinInfluenceLine(ByRef iGS As Integer,
                                                                   ByRef ListOfWalls As StageListHelpers.StageSettings,
                                                                   ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                                                   ByRef LevelSet As Integer,
                                                                   ByRef inProjectinfo As ProjectInfoHelper.ProjectInfo2,
                                                                   ByRef HMAX_X10 As Double,
                                                                   ByRef Aph_MAX_X10 As Double,
                                                                   ByRef MESmanager As CountryLookup.ProjectModel) As Double
            ' Surface elevation straight above the wall's X, read with walls ignored.
            Dim PhreaticLoos_X10 As Double = SurfaceCalculations.Y_SurfaceNoWalls(MydeltaM1.XCoordinate(), ListOfWalls)
            ' The base is capped at the surface, so HMAX_X10 is never negative; a wall bottom
            ' above the ground gives a height of zero.
            Dim BaseLoos_X10 As Double = Math.Min(MydeltaM1.ReturnBottom(), PhreaticLoos_X10)
            HMAX_X10 = PhreaticLoos_X10 - BaseLoos_X10
            Dim WL_ang As Double
            Dim IsSingleStage As Boolean
            ' LevelSet chooses which flag is passed to SingleStageSurfaceAlpha. The Boolean result
            ' says whether the surface is single-stage, and WL_ang, which is given to the call
            ' without any prior assignment here, is tested against GetDouble(8) below.
            If LevelSet <= BinaryResources.GetInt(1) Then
                IsSingleStage = SoilSpringSetup.SingleStageSurfaceAlpha(WL_ang, ListOfWalls, BinaryResources.GetInt(0) <> 0)
            Else
                IsSingleStage = SoilSpringSetup.SingleStageSurfaceAlpha(WL_ang, ListOfWalls, BinaryResources.GetInt(1) <> 0)
            End If

            Dim cuttingPoints As New List(Of NodeTools.Node)
            Dim SV_X10 As NodeTools.Node
            Dim LoosSubHMAX_X10 As Double
            ' Beta_turn_X10 is GetDouble(11) for the base unit system and the rounded
            ' GetDouble(1682) for any system numbered above GetInt(0). Dist1_X10 subtracts it from
            ' the retained height and is then used as a horizontal offset: a surface at 10 over a
            ' base at 2 gives 8 − Beta_turn_X10.
            Dim Beta_turn_X10 As Double = BinaryResources.GetDouble(11)
            If inProjectinfo.UnitSystem > BinaryResources.GetInt(0) Then Beta_turn_X10 = Math.Round(BinaryResources.GetDouble(1682), BinaryResources.GetInt(3))
            Dim Dist1_X10 As Double = PhreaticLoos_X10 - BaseLoos_X10 - Beta_turn_X10
            Dim i1 As Integer
            Dim SVslope_X10 As Double
            ' Rounding to GetInt(3) digits before the equality test lets an angle that is only
            ' numerically close to GetDouble(8) still take the horizontal branch.
            If IsSingleStage And Math.Round(WL_ang, BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) Then
                'Horizontal ground surface
                If LevelSet <= BinaryResources.GetInt(1) Then
                    'GS
                    i1 = ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    ' Only the X of SV_X10 is set in this branch; the line through it with slope
                    ' GetDouble(393) is intersected with LeftSurface.
                    SV_X10.X = MydeltaM1.XCoordinate()
                    SVslope_X10 = BinaryResources.GetDouble(393)
                    cuttingPoints = GeometryHelpers.VectorSurfaceLineIntersect(SV_X10, SVslope_X10, ListOfWalls.LeftSurface, BinaryResources.GetInt(0) <> 0) 'irregular surf
                    ' The default intersection lies Dist1_X10 back from the last LeftSurface
                    ' point. When more than GetInt(1) cutting points come back, the point at index
                    ' GetInt(1) replaces this default.
                    LoosSubHMAX_X10 = ListOfWalls.LeftSurface(i1).X - Dist1_X10
                    If cuttingPoints.Count > BinaryResources.GetInt(1) Then LoosSubHMAX_X10 = cuttingPoints(BinaryResources.GetInt(1)).X
                Else
                    'WL
                    LoosSubHMAX_X10 = Dist1_X10
                    ' 'WL' side of a horizontal surface: the default reach is Dist1_X10 itself
                    ' rather than an offset from a surface point, and the line uses slope
                    ' GetDouble(231) with the other flag value of VectorSurfaceLineIntersect.
                    SV_X10.X = MydeltaM1.XCoordinate()
                    SVslope_X10 = BinaryResources.GetDouble(231)
                    cuttingPoints = GeometryHelpers.VectorSurfaceLineIntersect(SV_X10, SVslope_X10, ListOfWalls.LeftSurface, BinaryResources.GetInt(1) <> 0)
                    If cuttingPoints.Count > BinaryResources.GetInt(1) Then LoosSubHMAX_X10 = cuttingPoints(BinaryResources.GetInt(1)).X
                End If
            Else
                ' General branch: the line starts Beta_turn_X10 below the base, at the last
                ' LeftSurface X for the 'GS' side.
                SV_X10.Y = BaseLoos_X10 - Beta_turn_X10
                If LevelSet <= BinaryResources.GetInt(1) Then
                    i1 = ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    SV_X10.X = ListOfWalls.LeftSurface(i1).X
                    SVslope_X10 = BinaryResources.GetDouble(393)
                    cuttingPoints = GeometryHelpers.VectorSurfaceLineIntersect(SV_X10, SVslope_X10, ListOfWalls.LeftSurface, BinaryResources.GetInt(0) <> 0)
                    LoosSubHMAX_X10 = ListOfWalls.LeftSurface(i1).X - Dist1_X10
                    If cuttingPoints.Count > BinaryResources.GetInt(1) Then LoosSubHMAX_X10 = cuttingPoints(BinaryResources.GetInt(1)).X

                    ' Re-reads the surface elevation at the found X for stage iGS. The loop after
                    ' it can only raise PhreaticLoos_X10, because every update goes through
                    ' Math.Max.
                    PhreaticLoos_X10 = SurfaceCalculations.Y_SurfaceNoWalls(iGS, LoosSubHMAX_X10, ListOfWalls)
                    For j = i1 To BinaryResources.GetInt(1) Step -1
                        If ListOfWalls.LeftSurface(j).X >= LoosSubHMAX_X10 Then PhreaticLoos_X10 = Math.Max(PhreaticLoos_X10, ListOfWalls.LeftSurface(j).X)
                    Next
                Else
                    i1 = ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    ' 'WL' side of a sloping surface: the default reach is measured forward from
                    ' the wall X, and the crossing found from the wall X replaces it when enough
                    ' points come back.
                    LoosSubHMAX_X10 = MydeltaM1.XCoordinate() + Dist1_X10
                    SV_X10.X = MydeltaM1.XCoordinate()
                    SVslope_X10 = BinaryResources.GetDouble(231)
                    cuttingPoints = GeometryHelpers.VectorSurfaceLineIntersect(SV_X10, SVslope_X10, ListOfWalls.LeftSurface, BinaryResources.GetInt(1) <> 0)
                    If cuttingPoints.Count > BinaryResources.GetInt(1) Then LoosSubHMAX_X10 = cuttingPoints(BinaryResources.GetInt(1)).X

                    PhreaticLoos_X10 = SurfaceCalculations.Y_SurfaceNoWalls(iGS, LoosSubHMAX_X10, ListOfWalls)
                    For j = BinaryResources.GetInt(1) To BinaryResources.GetInt(0) Step -1
                        If ListOfWalls.LeftSurface(j).X <= LoosSubHMAX_X10 Then PhreaticLoos_X10 = Math.Max(PhreaticLoos_X10, ListOfWalls.LeftSurface(j).X)
                    Next
                End If
                ' HMAX_X10 is rebuilt from the recomputed elevation only in this branch; the
                ' horizontal branch keeps the height found at the wall.
                HMAX_X10 = PhreaticLoos_X10 - BaseLoos_X10
            End If
            ' Hands the intersection X back through Aph_MAX_X10; callers read it as the influence
            ' distance.
            Aph_MAX_X10 = LoosSubHMAX_X10
            Return PhreaticLoos_X10
        End Function
        ''' <summary>
        ''' RetainingWall overload with the same outputs and branch structure as the WallSolver one.
        ''' The elevation and base come from the design-section ground and excavation levels, the
        ''' start X comes from the last LeftSurface point or the first RightSurface point, and
        ''' surface elevations are read with Y_Surface, which also takes the wall and MESmanager.
        ''' SetApparentPressuresBase and the RetainingWall overload of
        ''' SetInflunceZoneAsSlidingSurface reach this overload.
        ''' </summary>
        Public Shared Function FindMaxElevationWithinInfluenceLine(ByRef iGS As Integer,
                                                                   ByRef ListOfWalls As StageListHelpers.StageSettings,
                                                                   ByRef MydeltaM1 As WallAnalysis.RetainingWall,
                                                                   ByRef LevelSet As Integer,
                                                                   ByRef inProjectinfo As ProjectInfoHelper.ProjectInfo2,
                                                                   ByRef HMAX_X10 As Double,
                                                                   ByRef Aph_MAX_X10 As Double,
                                                                   ByRef MESmanager As CountryLookup.ProjectModel) As Double

            Dim PhreaticLoos_X10 As Double = SummaryTableBuilder.DesignSection.GetGroundLevel(ListOfWalls)
            Dim BaseLoos_X10 As Double = SummaryTableBuilder.DesignSection.GetExcavationLevel(ListOfWalls)
            ' HMAX_X10 here is the plain difference of the two design-section levels, with no cap
            ' of the base at the ground.
            HMAX_X10 = PhreaticLoos_X10 - BaseLoos_X10
            Dim WL_ang As Double
            Dim IsSingleStage As Boolean
            If LevelSet <= BinaryResources.GetInt(1) Then
                IsSingleStage = SoilSpringSetup.SingleStageSurfaceAlpha(WL_ang, ListOfWalls, BinaryResources.GetInt(0) <> 0)
            Else
                IsSingleStage = SoilSpringSetup.SingleStageSurfaceAlpha(WL_ang, ListOfWalls, BinaryResources.GetInt(1) <> 0)
            End If

            Dim cuttingPoints As New List(Of NodeTools.Node)
            ' This overload builds SV_X10 with a constructor that takes a Boolean derived from a
            ' resource value, before setting its coordinates.
            Dim SV_X10 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim LoosSubHMAX_X10 As Double
            Dim Beta_turn_X10 As Double = BinaryResources.GetDouble(11)
            If inProjectinfo.UnitSystem > BinaryResources.GetInt(0) Then Beta_turn_X10 = Math.Round(BinaryResources.GetDouble(1682), BinaryResources.GetInt(3))
            Dim Dist1_X10 As Double = PhreaticLoos_X10 - BaseLoos_X10 - Beta_turn_X10
            Dim i1 As Integer
            Dim SVslope_X10 As Double
            If IsSingleStage And Math.Round(WL_ang, BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) Then
                'Horizontal ground surface
                If LevelSet <= BinaryResources.GetInt(1) Then
                    'GS
                    i1 = ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    ' 'GS' side of a horizontal surface: the line starts at the last LeftSurface
                    ' point rather than at a solver X.
                    SV_X10.X = ListOfWalls.LeftSurface(i1).X
                    SVslope_X10 = BinaryResources.GetDouble(393)
                    cuttingPoints = GeometryHelpers.VectorSurfaceLineIntersect(SV_X10, SVslope_X10, ListOfWalls.LeftSurface, BinaryResources.GetInt(0) <> 0) 'irregular surf
                    LoosSubHMAX_X10 = ListOfWalls.LeftSurface(i1).X - Dist1_X10
                    If cuttingPoints.Count > BinaryResources.GetInt(1) Then LoosSubHMAX_X10 = cuttingPoints(BinaryResources.GetInt(1)).X
                Else
                    'WL
                    LoosSubHMAX_X10 = ListOfWalls.RightSurface(BinaryResources.GetInt(1)).X + Dist1_X10
                    ' 'WL' side: both the default reach and the start X come from the first
                    ' RightSurface point, while the crossing is searched on LeftSurface.
                    SV_X10.X = ListOfWalls.RightSurface(BinaryResources.GetInt(1)).X
                    SVslope_X10 = BinaryResources.GetDouble(231)
                    cuttingPoints = GeometryHelpers.VectorSurfaceLineIntersect(SV_X10, SVslope_X10, ListOfWalls.LeftSurface, BinaryResources.GetInt(1) <> 0)
                    If cuttingPoints.Count > BinaryResources.GetInt(1) Then LoosSubHMAX_X10 = cuttingPoints(BinaryResources.GetInt(1)).X
                End If
            Else
                SV_X10.Y = BaseLoos_X10 - Beta_turn_X10
                If LevelSet <= BinaryResources.GetInt(1) Then
                    i1 = ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    SV_X10.X = ListOfWalls.LeftSurface(i1).X
                    SVslope_X10 = BinaryResources.GetDouble(393)
                    cuttingPoints = GeometryHelpers.VectorSurfaceLineIntersect(SV_X10, SVslope_X10, ListOfWalls.LeftSurface, BinaryResources.GetInt(0) <> 0)
                    LoosSubHMAX_X10 = ListOfWalls.LeftSurface(i1).X - Dist1_X10
                    If cuttingPoints.Count > BinaryResources.GetInt(1) Then LoosSubHMAX_X10 = cuttingPoints(BinaryResources.GetInt(1)).X

                    ' Y_Surface reads the elevation at the found X and takes the wall, MESmanager
                    ' and a resource flag in addition to the stage and X.
                    PhreaticLoos_X10 = SurfaceCalculations.Y_Surface(iGS, LoosSubHMAX_X10, ListOfWalls, MydeltaM1, MESmanager, BinaryResources.GetInt(1) <> 0)
                    For j = i1 To BinaryResources.GetInt(1) Step -1
                        If ListOfWalls.LeftSurface(j).X >= LoosSubHMAX_X10 Then PhreaticLoos_X10 = Math.Max(PhreaticLoos_X10, ListOfWalls.LeftSurface(j).X)
                    Next
                Else
                    ' i1 is taken from the RightSurface bound here; the loop below reads
                    ' RightSurface X values and can only raise PhreaticLoos_X10.
                    i1 = ListOfWalls.RightSurface.GetUpperBound(BinaryResources.GetInt(1))
                    LoosSubHMAX_X10 = ListOfWalls.RightSurface(BinaryResources.GetInt(1)).X + Dist1_X10
                    SV_X10.X = ListOfWalls.RightSurface(BinaryResources.GetInt(1)).X
                    SVslope_X10 = BinaryResources.GetDouble(231)
                    cuttingPoints = GeometryHelpers.VectorSurfaceLineIntersect(SV_X10, SVslope_X10, ListOfWalls.LeftSurface, BinaryResources.GetInt(1) <> 0)
                    If cuttingPoints.Count > BinaryResources.GetInt(1) Then LoosSubHMAX_X10 = cuttingPoints(BinaryResources.GetInt(1)).X

                    PhreaticLoos_X10 = SurfaceCalculations.Y_Surface(iGS, LoosSubHMAX_X10, ListOfWalls, MydeltaM1, MESmanager, BinaryResources.GetInt(1) <> 0)
                    For j = BinaryResources.GetInt(1) To BinaryResources.GetInt(0) Step -1
                        If ListOfWalls.RightSurface(j).X <= LoosSubHMAX_X10 Then PhreaticLoos_X10 = Math.Max(PhreaticLoos_X10, ListOfWalls.RightSurface(j).X)
                    Next
                End If
                HMAX_X10 = PhreaticLoos_X10 - BaseLoos_X10
            End If
            ' As in the solver overload, the intersection X goes out through Aph_MAX_X10 and the
            ' elevation is the return value.
            Aph_MAX_X10 = LoosSubHMAX_X10
            Return PhreaticLoos_X10
        End Function
#Region "WMATA for an apparent pressure"
        ''' <summary>
        ''' Adds the horizontal pressure of one surface load into column Supno of the solver's
        ''' SurchargeK and SurchargeL arrays. sup_surface is the load magnitude, y its elevation and
        ''' Dist1 its horizontal distance from the wall, and SetPressuresAlongSVindex picks one of
        ''' four coefficient sets. The profile rises linearly from zero at the load node to a peak
        ''' Pssv_WMATA lower down, then moves linearly toward PsDX at the wall base. PsDX is also
        ''' added once at the last node of SurchargeK. Values are added rather than assigned, so
        ''' several loads on the same column accumulate.
        ''' </summary>
        Public Shared Sub SetWMATAsurcharge(ByRef Supno As Integer,
                                            ByRef sup_surface As Double,
                                            ByRef WithinInfluenceWall_i1 As Integer,
                                            ByRef ListOfWalls As StageListHelpers.StageSettings,
                                            ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                            ByRef SetPressuresAlongSVindex As Integer,
                                            ByRef y As Double,
                                            ByRef Dist1 As Double,
                                            Optional ByRef Bmax_BlockLoad As Double = -1,
                                            Optional ByRef Bturn_BlockEL As Double = -1)

            Dim BetaCrit, lx1, B_X10_StripAxis_SurchargeFactor, passiveFactor As Double
            ' The wall height runs from the surface at the wall X (walls ignored) to the solver
            ' bottom and is floored at GetDouble(8). A height at or below that floor ends the
            ' routine with nothing added.
            Dim Beta_top As Double = SurfaceCalculations.Y_SurfaceNoWalls(MydeltaM1.XCoordinate(), ListOfWalls)
            Dim WallHeight As Double = Math.Max(Beta_top - MydeltaM1.ReturnBottom(), BinaryResources.GetDouble(8))
            If WallHeight <= BinaryResources.GetDouble(8) Then Exit Sub
            'Beta_bottom
            Dim Beta_bottom As Double = Beta_top - WallHeight
            ' Past the check above, Beta_bottom equals the solver bottom exactly. A load at or
            ' below it adds nothing.
            If y <= Beta_bottom Then Exit Sub
            ' DD is the load's height above the wall base, and Beta_wmata = Dist1/DD is the
            ' tangent of the angle from the base to the load: a load 3 across and 6 up gives 0.5.
            Dim DD As Double = y - Beta_bottom
            If DD <= BinaryResources.GetDouble(8) Then Exit Sub
            ' tan beta1  Beta_wmata
            Dim Beta_wmata As Double = Dist1 / DD
            ' i1 is the solver node at the load's elevation, raised to at least GetInt(1).
            ' n_WMATA_distribution, the node count, bounds the lower loop and marks where PsDX is
            ' added.
            Dim i1 As Integer = MydeltaM1.Find_iAtEL(y)
            Dim n_WMATA_distribution As Integer = MydeltaM1.NodeCount()
            i1 = Math.Max(i1, BinaryResources.GetInt(1))
            Dim r2 As Integer = BinaryResources.GetInt(0)

            ' Each case sets BetaCrit (how far below the load the peak sits), lx1 (with
            ' Beta_wmata, the fraction of the peak reached at the base), the base coefficient and
            ' the reduction per unit of Beta_wmata. Cases 0 and 3 also set the exponent r2 on DD.
            ' Any other index leaves the four Doubles at zero and r2 at GetInt(0). Strip and line
            ' loads pass GetInt(0) as the index and footings pass GetInt(1).
            Select Case SetPressuresAlongSVindex
                Case 0
                    BetaCrit = BinaryResources.GetDouble(111)
                    lx1 = BinaryResources.GetDouble(22)
                    B_X10_StripAxis_SurchargeFactor = BinaryResources.GetDouble(1683)
                    passiveFactor = BinaryResources.GetDouble(239)
                    r2 = BinaryResources.GetInt(3)
                Case 1
                    BetaCrit = BinaryResources.GetDouble(22)
                    lx1 = BinaryResources.GetDouble(1)
                    B_X10_StripAxis_SurchargeFactor = BinaryResources.GetDouble(102)
                    passiveFactor = BinaryResources.GetDouble(17)
                Case 2
                    BetaCrit = BinaryResources.GetDouble(111)
                    lx1 = BinaryResources.GetDouble(1)
                    B_X10_StripAxis_SurchargeFactor = BinaryResources.GetDouble(155)
                    passiveFactor = BinaryResources.GetDouble(17)
                Case 3
                    BetaCrit = BinaryResources.GetDouble(111)
                    lx1 = BinaryResources.GetDouble(22)
                    B_X10_StripAxis_SurchargeFactor = BinaryResources.GetDouble(52)
                    passiveFactor = BinaryResources.GetDouble(51)
                    r2 = BinaryResources.GetInt(3)
            End Select
            Dim tanbeta1 As Double = Dist1 / DD
            ' tanbeta1*DD reduces to Dist1, so the peak elevation lies BetaCrit*Dist1 below the
            ' load. A load at 10 with Dist1 of 4 puts the peak at 10 − 4*BetaCrit, and a peak at
            ' or below the base exits without adding anything.
            Dim QA_initial_no_factor_of_safety As Double = y - BetaCrit * tanbeta1 * DD
            If QA_initial_no_factor_of_safety <= Beta_bottom Then Exit Sub

            ' Peak pressure: the load times the base coefficient reduced by
            ' passiveFactor*Beta_wmata, floored at GetDouble(8), divided by DD to the power r2,
            ' and multiplied by (GetInt(1) − WithinInfluenceWall_i1). Callers pass LoadingIndex as
            ' that last argument, so the side of the load scales the peak. PsDX, the base
            ' pressure, is lx1*Beta_wmata times the peak.
            Dim Pssv_WMATA As Double = (BinaryResources.GetInt(1) - WithinInfluenceWall_i1) * Math.Max(B_X10_StripAxis_SurchargeFactor - passiveFactor * Beta_wmata, BinaryResources.GetDouble(8)) * sup_surface / DD ^ r2
            Dim PsDX As Double = lx1 * Beta_wmata * Pssv_WMATA
            ' A peak equal to GetDouble(8) exits before any array is touched.
            If Pssv_WMATA = BinaryResources.GetDouble(8) Then Exit Sub

            ' LEVEL_EL2 is the node at the peak elevation, kept no smaller than i1 + GetInt(0), so
            ' the upper loop always starts at the load node.
            Dim LEVEL_EL2 As Integer = MydeltaM1.Find_iAtEL(QA_initial_no_factor_of_safety)
            ' Beta limit CHECK
            LEVEL_EL2 = Math.Max(i1 + BinaryResources.GetInt(0), LEVEL_EL2)
            Dim Recom_DeltaK As Double
            ' Block loads only: when Bmax_BlockLoad exceeds GetDouble(8), it acts as a width and
            ' Bturn_BlockEL as a centre elevation. topEl and botEl bound a band of
            ' ±GetDouble(1684)*Bmax around the centre, and petalo_top and petalo_bot bound a band
            ' of ±Bmax/GetDouble(43). The solver's RES.y, compared with these bounds, decides
            ' whether the routine exits and how much the peak is reduced. Strip and line loads
            ' pass GetDouble(3) for both arguments; footings pass their projected width and
            ' CenterY.
            If Bmax_BlockLoad > BinaryResources.GetDouble(8) Then
                Dim topEl As Double = Bturn_BlockEL + BinaryResources.GetDouble(1684) * Bmax_BlockLoad
                Dim botEl As Double = Bturn_BlockEL - BinaryResources.GetDouble(1684) * Bmax_BlockLoad
                Dim petalo_top As Double = Bturn_BlockEL + Bmax_BlockLoad / BinaryResources.GetDouble(43)
                Dim petalo_bot As Double = Bturn_BlockEL - Bmax_BlockLoad / BinaryResources.GetDouble(43)
                If If(MydeltaM1.RES.y <= botEl, 0, 1) = BinaryResources.GetInt(1) Or If(MydeltaM1.RES.y >= topEl, 0, 1) = BinaryResources.GetInt(1) Then Exit Sub
                'reduction coefficient
                Dim Recom_DM As Double = BinaryResources.GetDouble(9)
                If MydeltaM1.RES.y > botEl And MydeltaM1.RES.y < petalo_bot Then
                    Recom_DM = (MydeltaM1.RES.y - botEl) / (BinaryResources.GetDouble(17) * Bmax_BlockLoad)
                End If
                If MydeltaM1.RES.y > petalo_top And MydeltaM1.RES.y < topEl Then
                    Recom_DM = (topEl - MydeltaM1.RES.y) / (BinaryResources.GetDouble(17) * Bmax_BlockLoad)
                End If
                Pssv_WMATA = Pssv_WMATA * Math.Abs(Recom_DM)
            End If

            ' Rising segment: node k gets Pssv times (EL(i1) − EL(k)) / (EL(i1) − EL(LEVEL_EL2)),
            ' which is 0 at i1 and the full peak at LEVEL_EL2. With EL(i1) = 10, EL(LEVEL_EL2) = 6
            ' and Pssv = 20, the node at 8 gets 10. SurchargeK and SurchargeL receive the same
            ' increment.
            For LEVEL_ELindex = i1 To LEVEL_EL2
                Recom_DeltaK = (MydeltaM1.RES.EL(i1) - MydeltaM1.RES.EL(LEVEL_ELindex)) * Pssv_WMATA / (MydeltaM1.RES.EL(i1) - MydeltaM1.RES.EL(LEVEL_EL2))
                MydeltaM1.SurchargeK(LEVEL_ELindex, Supno) += Recom_DeltaK
                MydeltaM1.SurchargeL(LEVEL_ELindex, Supno) += Recom_DeltaK
            Next
            ' Lower segment: from LEVEL_EL2 + GetInt(0) to n − GetInt(0), the value moves linearly
            ' from Pssv at the peak elevation to PsDX at Beta_bottom. With EL(LEVEL_EL2) = 6,
            ' Beta_bottom = 0, Pssv = 20 and PsDX = 8, a node at 3 gets 20 − 3*12/6 = 14.
            For LEVEL_ELindex = LEVEL_EL2 + BinaryResources.GetInt(0) To n_WMATA_distribution - BinaryResources.GetInt(0)
                Recom_DeltaK = Pssv_WMATA - (MydeltaM1.RES.EL(LEVEL_EL2) - MydeltaM1.RES.EL(LEVEL_ELindex)) * (Pssv_WMATA - PsDX) / (MydeltaM1.RES.EL(LEVEL_EL2) - Beta_bottom)
                MydeltaM1.SurchargeK(LEVEL_ELindex, Supno) += Recom_DeltaK
                MydeltaM1.SurchargeL(LEVEL_ELindex, Supno) += Recom_DeltaK
            Next
            ' The base pressure PsDX is added once more at index n_WMATA_distribution, in
            ' SurchargeK only; SurchargeL gets no matching entry.
            MydeltaM1.SurchargeK(n_WMATA_distribution, Supno) += PsDX
        End Sub
        ''' <summary>
        ''' Strip load on the solver: builds the one-slice influence zone from the WallSolver and
        ''' passes it to the overload that takes a prepared zone.
        ''' </summary>
        Public Shared Sub CalculateStripSurcharge(ByRef selectedSurchargeLoad As SurchargeCalculations.Surcharge,
                                        ByRef i_work As Integer,
                                        ByRef LoadingIndex As Integer,
                                        ByRef ListOfWalls As StageListHelpers.StageSettings,
                                        ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                        ByRef designSection As SummaryTableBuilder.DesignSection,
                                        ByRef inProject As SoilCodeDefaults.SoilCodeSet,
                                        ByRef WorkStageIndex As Integer,
                                        ByRef DElFromDisp As Boolean,
                                        ByRef Wall_MaxHorDisp As Double,
                                        ByRef JM_MaxHorDisp As Double,
                                        ByRef MESmanager As CountryLookup.ProjectModel)


            Dim PHIR_MESexcavSurch As Double = Nothing
            Dim InfluenceZonePoints As New SlopeStability2.SlopeAnalysis
            InfluenceZonePoints = SetInflunceZoneAsSlidingSurface(i_work, ListOfWalls, MydeltaM1, LoadingIndex, designSection, PHIR_MESexcavSurch, MESmanager)
            CalculateStripSurcharge(selectedSurchargeLoad, i_work, LoadingIndex, ListOfWalls, MydeltaM1, designSection, inProject, WorkStageIndex, DElFromDisp, Wall_MaxHorDisp, JM_MaxHorDisp, InfluenceZonePoints, MESmanager)

        End Sub
        ''' <summary>
        ''' Core strip-load routine: measures the strip's vertical load inside the first slice with
        ''' Qy_StripLoad, then spreads it with SetWMATAsurcharge. The strip's edge X and depth come
        ''' from entry GetInt(0) when LoadingIndex &lt;= GetInt(1) and from entry GetInt(1)
        ''' otherwise, so the distance to the wall is measured from the edge chosen for the load's
        ''' side.
        ''' </summary>
        Public Shared Sub CalculateStripSurcharge(ByRef selectedSurchargeLoad As SurchargeCalculations.Surcharge,
                                          ByRef i_work As Integer,
                                          ByRef LoadingIndex As Integer,
                                          ByRef ListOfWalls As StageListHelpers.StageSettings,
                                          ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                          ByRef designSection As SummaryTableBuilder.DesignSection,
                                          ByRef inProject As SoilCodeDefaults.SoilCodeSet,
                                          ByRef WorkStageIndex As Integer,
                                          ByRef DElFromDisp As Boolean,
                                          ByRef Wall_MaxHorDisp As Double,
                                          ByRef JM_MaxHorDisp As Double,
                                          ByRef InfluenceZonePoints As SlopeStability2.SlopeAnalysis,
                                          ByRef MESmanager As CountryLookup.ProjectModel)


            Dim DistFromTheWall_X10, BlockELtop_X10 As Double
            Dim BlockEL, BlockELBase As Double

            ' OrElse short-circuits, so IsFieldSurcharge is not read for a load already on the
            ' wall; either flag ends the routine with nothing added.
            If selectedSurchargeLoad.IsOnWall OrElse selectedSurchargeLoad.IsFieldSurcharge Then Exit Sub
            Dim z_StiffnessFactor As Double
            ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            DistFromTheWall_X10 = MydeltaM1.XCoordinate()
            ' Qy_StripLoad measures the strip within slice GetInt(1), using its left and right X,
            ' bottom levels and heads. BlockEL and BlockELBase are handed to it as ByRef
            ' arguments.
            Dim BlockH As Double = InfluenceZonePoints.Qy_StripLoad(i_work,
                                                                     selectedSurchargeLoad,
                                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftX,
                                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY,
                                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightX,
                                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLevel,
                                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftHead,
                                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightHead,
                                                                     designSection,
                                                                     BlockEL,
                                                                     BlockELBase, JM_MaxHorDisp, MESmanager)
            ' A measured load equal to GetDouble(8) ends the routine before any surcharge is
            ' spread.
            If BlockH = BinaryResources.GetDouble(8) Then Exit Sub

            If LoadingIndex <= BinaryResources.GetInt(1) Then
                BlockELtop_X10 = selectedSurchargeLoad.GetX(BinaryResources.GetInt(0))
                z_StiffnessFactor = selectedSurchargeLoad.GetZ(BinaryResources.GetInt(0), i_work)
            Else
                BlockELtop_X10 = selectedSurchargeLoad.GetX(BinaryResources.GetInt(1))
                z_StiffnessFactor = selectedSurchargeLoad.GetZ(BinaryResources.GetInt(1), i_work)
            End If
            ' Dist1_X10 is the absolute horizontal gap between the wall X and the chosen strip
            ' edge, so an edge 3 to either side gives 3.
            Dim Dist1_X10 As Double = Math.Abs(DistFromTheWall_X10 - BlockELtop_X10)
            ' i_work serves as both the Supno column and the stage passed to GetZ. LoadingIndex
            ' becomes WithinInfluenceWall_i1, and GetDouble(3) fills both block arguments.
            SetWMATAsurcharge(i_work,
                              BlockH,
                              LoadingIndex,
                              ListOfWalls,
                              MydeltaM1,
                              BinaryResources.GetInt(0),
                              z_StiffnessFactor,
                              Dist1_X10,
                              BinaryResources.GetDouble(3), BinaryResources.GetDouble(3))

        End Sub
        ''' <summary>
        ''' RetainingWall variant: the influence zone comes from the RetainingWall overload, with
        ''' design-section levels and surface-end X positions, while the pressures are still added
        ''' to the WallSolver.
        ''' </summary>
        Public Shared Sub CalculateStripSurcharge(ByRef selectedSurchargeLoad As SurchargeCalculations.Surcharge,
                                          ByRef i_work As Integer,
                                          ByRef LoadingIndex As Integer,
                                          ByRef ListOfWalls As StageListHelpers.StageSettings,
                                          ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                          ByRef designSection As SummaryTableBuilder.DesignSection,
                                          ByRef inProject As SoilCodeDefaults.SoilCodeSet,
                                          ByRef WorkStageIndex As Integer,
                                          ByRef DElFromDisp As Boolean,
                                          ByRef Wall_MaxHorDisp As Double,
                                          ByRef JM_MaxHorDisp As Double,
                                          ByRef MyKaMultFactor As WallAnalysis.RetainingWall,
                                          ByRef MESmanager As CountryLookup.ProjectModel)


            Dim PHIR_MESexcavSurch As Double = Nothing
            Dim InfluenceZonePoints As New SlopeStability2.SlopeAnalysis
            InfluenceZonePoints = SetInflunceZoneAsSlidingSurface(i_work, ListOfWalls, MyKaMultFactor, LoadingIndex, designSection, PHIR_MESexcavSurch, MESmanager)
            CalculateStripSurcharge(selectedSurchargeLoad, i_work, LoadingIndex, ListOfWalls, MydeltaM1, designSection, inProject, WorkStageIndex, DElFromDisp, Wall_MaxHorDisp, JM_MaxHorDisp, InfluenceZonePoints, MESmanager)
        End Sub
        ''' <summary>
        ''' Line load on the solver: builds the zone from the WallSolver and uses the core line-load
        ''' routine, whose second parameter receives i_work.
        ''' </summary>
        Public Shared Sub CalculateLineLoad(ByRef selectedLineLoad As LineLoads.LineLoad,
                                    ByRef i_work As Integer,
                                    ByRef LoadingIndex As Integer,
                                    ByRef ListOfWalls As StageListHelpers.StageSettings,
                                    ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                    ByRef designSection As SummaryTableBuilder.DesignSection,
                                    ByRef inProject As SoilCodeDefaults.SoilCodeSet,
                                    ByRef WorkStageIndex As Integer,
                                    ByRef DElFromDisp As Boolean,
                                    ByRef Wall_MaxHorDisp As Double,
                                    ByRef JM_MaxHorDisp As Double,
                                    ByRef MESmanager As CountryLookup.ProjectModel)

            Dim InfluenceZonePoints As New SlopeStability2.SlopeAnalysis
            Dim PHIR_MESexcavSurch As Double = Nothing
            InfluenceZonePoints = SetInflunceZoneAsSlidingSurface(i_work, ListOfWalls, MydeltaM1, LoadingIndex, designSection, PHIR_MESexcavSurch, MESmanager)
            CalculateLineLoad(selectedLineLoad, i_work, LoadingIndex, ListOfWalls, MydeltaM1, designSection, inProject, WorkStageIndex, DElFromDisp, Wall_MaxHorDisp, JM_MaxHorDisp, InfluenceZonePoints, MESmanager)

        End Sub
        ''' <summary>
        ''' RetainingWall variant: builds the zone from the RetainingWall and calls
        ''' CalculateLineLoadFull, which measures the distance from the surface end on the load's
        ''' side instead of from the solver X.
        ''' </summary>
        Public Shared Sub CalculateLineLoad(ByRef selectedLineLoad As LineLoads.LineLoad,
                                   ByRef i_work As Integer,
                                   ByRef LoadingIndex As Integer,
                                   ByRef ListOfWalls As StageListHelpers.StageSettings,
                                   ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                   ByRef designSection As SummaryTableBuilder.DesignSection,
                                   ByRef inProject As SoilCodeDefaults.SoilCodeSet,
                                   ByRef WorkStageIndex As Integer,
                                   ByRef DElFromDisp As Boolean,
                                   ByRef Wall_MaxHorDisp As Double,
                                   ByRef JM_MaxHorDisp As Double,
                                   ByRef MyKaMultFactor As WallAnalysis.RetainingWall,
                                   ByRef MESmanager As CountryLookup.ProjectModel)

            Dim InfluenceZonePoints As New SlopeStability2.SlopeAnalysis
            Dim PHIR_MESexcavSurch As Double = Nothing
            InfluenceZonePoints = SetInflunceZoneAsSlidingSurface(i_work, ListOfWalls, MyKaMultFactor, LoadingIndex, designSection, PHIR_MESexcavSurch, MESmanager)
            CalculateLineLoadFull(selectedLineLoad, i_work, LoadingIndex, ListOfWalls, MydeltaM1, designSection, inProject, WorkStageIndex, DElFromDisp, Wall_MaxHorDisp, JM_MaxHorDisp, InfluenceZonePoints, MESmanager)

        End Sub
        ''' <summary>
        ''' Core line-load routine. The parameter named WorkStageIndex carries the index that
        ''' callers pass as i_work; it is used for Qy_LineLoad, for ZPositions and as Supno. Loads
        ''' on the wall are skipped. The zone and its slices are copied into WorkLineLoad, and
        ''' Qy_LineLoad runs on that copy with the passed zone as reference. The distance is
        ''' measured from the solver's wall X to the load's XPosition.
        ''' </summary>
        Public Shared Sub CalculateLineLoad(ByRef selectedLineLoad As LineLoads.LineLoad,
                                   ByRef WorkStageIndex As Integer,
                                   ByRef LoadingIndex As Integer,
                                   ByRef ListOfWalls As StageListHelpers.StageSettings,
                                   ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                   ByRef designSection As SummaryTableBuilder.DesignSection,
                                   ByRef inProject As SoilCodeDefaults.SoilCodeSet,
                                   ByRef iChange As Integer,
                                   ByRef DElFromDisp As Boolean,
                                   ByRef Wall_MaxHorDisp As Double,
                                   ByRef JM_MaxHorDisp As Double,
                                   ByRef InfluenceZonePoints As SlopeStability2.SlopeAnalysis,
                                   ByRef MESmanager As CountryLookup.ProjectModel)

            Dim DistFromTheWall_X10, LineLoadMax_X10 As Double
            If selectedLineLoad.IsOnWall Then Exit Sub
            Dim nx1 As Integer = ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            DistFromTheWall_X10 = MydeltaM1.XCoordinate()
            Dim WorkLineLoad As New SlopeStability2.SlopeAnalysis
            InfluenceZonePoints.Copy(InfluenceZonePoints, WorkLineLoad)
            InfluenceZonePoints.CopySlices(InfluenceZonePoints, WorkLineLoad)
            WorkLineLoad.Qy_LineLoad(WorkStageIndex, selectedLineLoad, designSection, InfluenceZonePoints, JM_MaxHorDisp, MESmanager)

            ' The total of the copy's Qy values is the load that gets spread; a total equal to
            ' GetDouble(8) adds nothing.
            LineLoadMax_X10 = WorkLineLoad.GetTotalQyLoad()
            If LineLoadMax_X10 = BinaryResources.GetDouble(8) Then Exit Sub

            Dim BlockELtop_X10 As Double = selectedLineLoad.XPosition
            ' The depth is read from ZPositions at the stage index, so that array must have an
            ' entry for it.
            Dim z_StiffnessFactor As Double = selectedLineLoad.ZPositions(WorkStageIndex)
            Dim Dist1_X10 As Double = Math.Abs(DistFromTheWall_X10 - BlockELtop_X10) ' distance of stress
            SetWMATAsurcharge(WorkStageIndex,
                              LineLoadMax_X10,
                              LoadingIndex,
                              ListOfWalls,
                              MydeltaM1,
                              BinaryResources.GetInt(0),
                              z_StiffnessFactor,
                              Dist1_X10,
                              BinaryResources.GetDouble(3),
                              BinaryResources.GetDouble(3))

        End Sub
        ''' <summary>
        ''' Same steps as the core line-load routine except for the reference X: the last
        ''' LeftSurface point when LoadingIndex &lt;= GetInt(1), the first RightSurface point
        ''' otherwise. This matches the zone built by the RetainingWall overload.
        ''' </summary>
        Public Shared Sub CalculateLineLoadFull(ByRef selectedLineLoad As LineLoads.LineLoad,
                                   ByRef WorkStageIndex As Integer,
                                   ByRef LoadingIndex As Integer,
                                   ByRef ListOfWalls As StageListHelpers.StageSettings,
                                   ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                   ByRef designSection As SummaryTableBuilder.DesignSection,
                                   ByRef inProject As SoilCodeDefaults.SoilCodeSet,
                                   ByRef iChange As Integer,
                                   ByRef DElFromDisp As Boolean,
                                   ByRef Wall_MaxHorDisp As Double,
                                   ByRef JM_MaxHorDisp As Double,
                                   ByRef InfluenceZonePoints As SlopeStability2.SlopeAnalysis,
                                   ByRef MESmanager As CountryLookup.ProjectModel)

            Dim DistFromTheWall_X10, LineLoadMax_X10 As Double
            If selectedLineLoad.IsOnWall Then Exit Sub
            Dim nx1 As Integer = ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            ' The reference X follows the side of the load: the left-surface end by default, the
            ' first right-surface point when LoadingIndex is above GetInt(1).
            DistFromTheWall_X10 = ListOfWalls.LeftSurface(nx1).X
            If LoadingIndex > BinaryResources.GetInt(1) Then
                DistFromTheWall_X10 = ListOfWalls.RightSurface(BinaryResources.GetInt(1)).X
            End If
            Dim WorkLineLoad As New SlopeStability2.SlopeAnalysis
            InfluenceZonePoints.Copy(InfluenceZonePoints, WorkLineLoad)
            InfluenceZonePoints.CopySlices(InfluenceZonePoints, WorkLineLoad)
            WorkLineLoad.Qy_LineLoad(WorkStageIndex, selectedLineLoad, designSection, InfluenceZonePoints, JM_MaxHorDisp, MESmanager)

            LineLoadMax_X10 = WorkLineLoad.GetTotalQyLoad()
            If LineLoadMax_X10 = BinaryResources.GetDouble(8) Then Exit Sub

            Dim BlockELtop_X10 As Double = selectedLineLoad.XPosition
            Dim z_StiffnessFactor As Double = selectedLineLoad.ZPositions(WorkStageIndex)
            Dim Dist1_X10 As Double = Math.Abs(DistFromTheWall_X10 - BlockELtop_X10) ' distance of stress
            SetWMATAsurcharge(WorkStageIndex,
                              LineLoadMax_X10,
                              LoadingIndex,
                              ListOfWalls,
                              MydeltaM1,
                              BinaryResources.GetInt(0),
                              z_StiffnessFactor,
                              Dist1_X10,
                              BinaryResources.GetDouble(3),
                              BinaryResources.GetDouble(3))

        End Sub
        ''' <summary>
        ''' Footing load on the solver: builds the zone from the WallSolver and takes the share of
        ''' the footing inside the slice from P_FootingWithinSlice, scaled by JM_MaxHorDisp. It then
        ''' spreads that load with coefficient set GetInt(1), passing the footing's projected width
        ''' and CenterY as block arguments, so the band reduction applies whenever that width
        ''' exceeds GetDouble(8).
        ''' </summary>
        Public Shared Sub CalculateFootingLoad(ByRef selectedFootingLoad As FootingModule.Footing,
                                       ByRef i_work As Integer,
                                       ByRef LoadingIndex As Integer,
                                       ByRef ListOfWalls As StageListHelpers.StageSettings,
                                       ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                       ByRef designSection As SummaryTableBuilder.DesignSection,
                                       ByRef inProject As SoilCodeDefaults.SoilCodeSet,
                                       ByRef WorkStageIndex As Integer,
                                       ByRef DElFromDisp As Boolean,
                                       ByRef Wall_MaxHorDisp As Double,
                                       ByRef JM_MaxHorDisp As Double,
                                       ByRef FRofPREl As Double,
                                       ByRef FRofGX As Double,
                                       ByRef MESmanager As CountryLookup.ProjectModel)

            Dim InfluenceZonePoints As New SlopeStability2.SlopeAnalysis
            Dim PHIR_MESexcavSurch As Double = Nothing
            InfluenceZonePoints = SetInflunceZoneAsSlidingSurface(i_work, ListOfWalls, MydeltaM1, LoadingIndex, designSection, PHIR_MESexcavSurch, MESmanager)

            Dim LineLoad As Double
            Dim FArea As Double
            Dim DistFromTheWall_X10 As Double
            Dim BlockELtop_X10 As Double
            Dim Dist1_X10 As Double

            ' FRofPREl and FRofGX are passed through to P_FootingWithinSlice together with the
            ' slice edges and levels, and the result is multiplied by JM_MaxHorDisp.
            LineLoad = JM_MaxHorDisp * FootingModule.P_FootingWithinSlice(selectedFootingLoad,
                                                     i_work,
                                                     FRofPREl,
                                                     FRofGX,
                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftX,
                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightX,
                                                     designSection,
                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY,
                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLevel,
                                                     MESmanager)
            If LineLoad = BinaryResources.GetDouble(8) Then Exit Sub
            ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            DistFromTheWall_X10 = MydeltaM1.XCoordinate()
            ' Edge X is CenterX shifted by LoadingIndex times the X-projection of the two base
            ' widths, each divided by GetDouble(11), at angle THETA in degrees. A LoadingIndex of
            ' 0 leaves CenterX unchanged.
            BlockELtop_X10 = selectedFootingLoad.CenterX - LoadingIndex * (selectedFootingLoad.BaseWidthX / BinaryResources.GetDouble(11) * Math.Cos(GeometryHelpers.ToRadians(selectedFootingLoad.THETA)) + selectedFootingLoad.BaseWidthY / BinaryResources.GetDouble(11) * Math.Sin(GeometryHelpers.ToRadians(selectedFootingLoad.THETA)))
            ' FArea is the footing's width projected on X, |BaseWidthX cos THETA| + |BaseWidthY
            ' sin THETA|. At THETA 0 a 2 by 4 footing gives 2; at 90 degrees it gives 4 plus a
            ' negligible cosine residue.
            FArea = Math.Abs(selectedFootingLoad.BaseWidthX * Math.Cos(GeometryHelpers.ToRadians(selectedFootingLoad.THETA))) + Math.Abs(selectedFootingLoad.BaseWidthY * Math.Sin(GeometryHelpers.ToRadians(selectedFootingLoad.THETA)))
            ' The footing's BaseElevation becomes the load elevation y in SetWMATAsurcharge,
            ' whereas strips and line loads use a stage Z value.
            Dim zFootingDepth As Double = selectedFootingLoad.BaseElevation
            Dist1_X10 = Math.Abs(DistFromTheWall_X10 - BlockELtop_X10)
            SetWMATAsurcharge(i_work,
                              LineLoad,
                              LoadingIndex,
                              ListOfWalls,
                              MydeltaM1,
                              BinaryResources.GetInt(1),
                              zFootingDepth,
                              Dist1_X10,
                              FArea,
                              selectedFootingLoad.CenterY)
        End Sub
        ''' <summary>
        ''' RetainingWall variant of the footing load: the zone comes from the RetainingWall
        ''' overload and the reference X from the surface end on the load's side; all other steps
        ''' and the coefficient set are unchanged.
        ''' </summary>
        Public Shared Sub CalculateFootingLoad(ByRef selectedFootingLoad As FootingModule.Footing,
                                   ByRef i_work As Integer,
                                   ByRef LoadingIndex As Integer,
                                   ByRef ListOfWalls As StageListHelpers.StageSettings,
                                   ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                   ByRef designSection As SummaryTableBuilder.DesignSection,
                                   ByRef inProject As SoilCodeDefaults.SoilCodeSet,
                                   ByRef WorkStageIndex As Integer,
                                   ByRef DElFromDisp As Boolean,
                                   ByRef Wall_MaxHorDisp As Double,
                                   ByRef JM_MaxHorDisp As Double,
                                   ByRef FRofPREl As Double,
                                   ByRef FRofGX As Double,
                                   ByRef MyKaMultFactor As WallAnalysis.RetainingWall,
                                   ByRef MESmanager As CountryLookup.ProjectModel)

            Dim InfluenceZonePoints As New SlopeStability2.SlopeAnalysis
            Dim PHIR_MESexcavSurch As Double = Nothing
            InfluenceZonePoints = SetInflunceZoneAsSlidingSurface(i_work, ListOfWalls, MyKaMultFactor, LoadingIndex, designSection, PHIR_MESexcavSurch, MESmanager)
            Dim LineLoad As Double
            Dim FArea As Double
            Dim DistFromTheWall_X10 As Double
            Dim BlockELtop_X10 As Double
            Dim Dist1_X10 As Double

            LineLoad = JM_MaxHorDisp * FootingModule.P_FootingWithinSlice(selectedFootingLoad,
                                                     i_work,
                                                     FRofPREl,
                                                     FRofGX,
                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftX,
                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightX,
                                                     designSection,
                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY,
                                                     InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLevel,
                                                     MESmanager)
            If LineLoad = BinaryResources.GetDouble(8) Then Exit Sub
            Dim nx1 = ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            ' ws_X10 is the last LeftSurface point for LoadingIndex <= GetInt(1) and the first
            ' RightSurface point otherwise.
            Dim ws_X10 As Double = ListOfWalls.LeftSurface(nx1).X
            If LoadingIndex > BinaryResources.GetInt(1) Then
                ws_X10 = ListOfWalls.RightSurface(BinaryResources.GetInt(1)).X
            End If
            DistFromTheWall_X10 = ws_X10
            BlockELtop_X10 = selectedFootingLoad.CenterX - LoadingIndex * (selectedFootingLoad.BaseWidthX / BinaryResources.GetDouble(11) * Math.Cos(GeometryHelpers.ToRadians(selectedFootingLoad.THETA)) + selectedFootingLoad.BaseWidthY / BinaryResources.GetDouble(11) * Math.Sin(GeometryHelpers.ToRadians(selectedFootingLoad.THETA)))
            FArea = Math.Abs(selectedFootingLoad.BaseWidthX * Math.Cos(GeometryHelpers.ToRadians(selectedFootingLoad.THETA))) + Math.Abs(selectedFootingLoad.BaseWidthY * Math.Sin(GeometryHelpers.ToRadians(selectedFootingLoad.THETA)))
            Dim zFootingDepth As Double = selectedFootingLoad.BaseElevation
            Dist1_X10 = Math.Abs(DistFromTheWall_X10 - BlockELtop_X10)
            SetWMATAsurcharge(i_work,
                              LineLoad,
                              LoadingIndex,
                              ListOfWalls,
                              MydeltaM1,
                              BinaryResources.GetInt(1),
                              zFootingDepth,
                              Dist1_X10,
                              FArea,
                              selectedFootingLoad.CenterY)
        End Sub
        ''' <summary>
        ''' Builds a SlopeAnalysis with one slice spanning the zone between the wall and the point
        ''' where the influence line meets the surface. The search writes the height to UricTEL and
        ''' the intersection X to InfluenceDist_X10, and that distance is also returned through
        ''' PHIR_MESexcavSurch. On the GS side the slice runs from the influence X on the left to
        ''' the wall X on the right; on the other side it is mirrored. The wall-side bottom lies
        ''' Beta_turn_X10 below the surface at the wall.
        ''' </summary>
        Public Shared Function SetInflunceZoneAsSlidingSurface(ByRef i_work As Integer,
                                                               ByRef ListOfWalls As StageListHelpers.StageSettings,
                                                               ByRef MydeltaM1 As WallAnalysis.WallSolver,
                                                               ByRef LoadingIndex As Integer,
                                                               ByRef inWorkingStage As SummaryTableBuilder.DesignSection, ByRef PHIR_MESexcavSurch As Double, ByRef MESmanager As CountryLookup.ProjectModel) As SlopeStability2.SlopeAnalysis

            Dim InfluenceZonePoints As New SlopeStability2.SlopeAnalysis()
            Dim UricTEL, InfluenceDist_X10 As Double
            FindMaxElevationWithinInfluenceLine(i_work, ListOfWalls, MydeltaM1, LoadingIndex, inWorkingStage.ProjectInfo, UricTEL, InfluenceDist_X10, MESmanager)

            ' Slices is resized to upper bound GetInt(0) − 1, and the entry at GetInt(1) is then
            ' created; the load routines read only that entry.
            ReDim InfluenceZonePoints.Slices(BinaryResources.GetInt(0) - 1)
            InfluenceZonePoints.Slices(BinaryResources.GetInt(1)) = New SlopeStability2.Slice(BinaryResources.GetInt(1))

            ' Uses the same unit-dependent offset as the influence-line search, so the slice
            ' bottom and the search are built from one offset.
            Dim Beta_turn_X10 As Double = BinaryResources.GetDouble(11)
            If inWorkingStage.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then Beta_turn_X10 = Math.Round(BinaryResources.GetDouble(1682), BinaryResources.GetInt(3))
            If LoadingIndex <= BinaryResources.GetInt(1) Then
                ' Left-side zone: at the influence X, the slice's bottom and head both sit at the
                ' surface elevation there; at the wall X, the head is the surface and the bottom
                ' lies Beta_turn_X10 lower.
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftX = InfluenceDist_X10
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY = SurfaceCalculations.Y_SurfaceNoWalls(i_work, InfluenceDist_X10, ListOfWalls)

                Dim nx1 = ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightX = MydeltaM1.XCoordinate()
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftHead = InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightHead = SurfaceCalculations.Y_SurfaceNoWalls(i_work, MydeltaM1.XCoordinate(), ListOfWalls)
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLevel = SurfaceCalculations.Y_SurfaceNoWalls(i_work, MydeltaM1.XCoordinate(), ListOfWalls) - Beta_turn_X10
            Else
                ' Mirrored zone for the other side: the influence X becomes the right edge and the
                ' wall X the left edge.
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightX = InfluenceDist_X10
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLevel = SurfaceCalculations.Y_SurfaceNoWalls(i_work, InfluenceDist_X10, ListOfWalls)
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightHead = InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY

                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftX = MydeltaM1.XCoordinate()
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftHead = SurfaceCalculations.Y_SurfaceNoWalls(i_work, MydeltaM1.XCoordinate(), ListOfWalls)
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY = SurfaceCalculations.Y_SurfaceNoWalls(i_work, MydeltaM1.XCoordinate(), ListOfWalls) - Beta_turn_X10
            End If
            PHIR_MESexcavSurch = InfluenceDist_X10

            Return InfluenceZonePoints
        End Function
        ''' <summary>
        ''' RetainingWall overload with the same slice layout. The surface at the influence X is
        ''' read with Y_Surface, and the wall edge uses the last LeftSurface point or the first
        ''' RightSurface point. That edge takes the design-section ground level as its head and the
        ''' excavation level minus Beta_turn_X10 as its bottom.
        ''' </summary>
        Public Shared Function SetInflunceZoneAsSlidingSurface(ByRef i_work As Integer,
                                                               ByRef ListOfWalls As StageListHelpers.StageSettings,
                                                               ByRef MydeltaM1 As WallAnalysis.RetainingWall,
                                                               ByRef LoadingIndex As Integer,
                                                               ByRef inWorkingStage As SummaryTableBuilder.DesignSection, ByRef PHIR_MESexcavSurch As Double, ByRef MESmanager As CountryLookup.ProjectModel) As SlopeStability2.SlopeAnalysis

            Dim InfluenceZonePoints As New SlopeStability2.SlopeAnalysis()
            Dim UricTEL, InfluenceDist_X10 As Double
            FindMaxElevationWithinInfluenceLine(i_work, ListOfWalls, MydeltaM1, LoadingIndex, inWorkingStage.ProjectInfo, UricTEL, InfluenceDist_X10, MESmanager)

            ReDim InfluenceZonePoints.Slices(BinaryResources.GetInt(0) - 1)
            InfluenceZonePoints.Slices(BinaryResources.GetInt(1)) = New SlopeStability2.Slice(BinaryResources.GetInt(1))

            Dim Beta_turn_X10 As Double = BinaryResources.GetDouble(11)
            If inWorkingStage.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then Beta_turn_X10 = Math.Round(BinaryResources.GetDouble(1682), BinaryResources.GetInt(3))
            If LoadingIndex <= BinaryResources.GetInt(1) Then
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftX = InfluenceDist_X10
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY = SurfaceCalculations.Y_Surface(i_work, InfluenceDist_X10, ListOfWalls, MydeltaM1, MESmanager, BinaryResources.GetInt(1) <> 0)

                Dim nx1 As Integer = ListOfWalls.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightX = ListOfWalls.LeftSurface(nx1).X
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftHead = InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightHead = SummaryTableBuilder.DesignSection.GetGroundLevel(ListOfWalls)
                ' Here the wall-side bottom is measured from the excavation level, not from the
                ' ground surface as in the solver overload.
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLevel = SummaryTableBuilder.DesignSection.GetExcavationLevel(ListOfWalls) - Beta_turn_X10
            Else
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightX = InfluenceDist_X10
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLevel = SurfaceCalculations.Y_Surface(i_work, InfluenceDist_X10, ListOfWalls, MydeltaM1, MESmanager, BinaryResources.GetInt(1) <> 0)
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).RightHead = InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY

                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftX = ListOfWalls.RightSurface(BinaryResources.GetInt(1)).X
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).LeftHead = SummaryTableBuilder.DesignSection.GetGroundLevel(ListOfWalls)
                InfluenceZonePoints.Slices(BinaryResources.GetInt(1)).BottomLeftY = SummaryTableBuilder.DesignSection.GetExcavationLevel(ListOfWalls) - Beta_turn_X10
            End If
            PHIR_MESexcavSurch = InfluenceDist_X10

            Return InfluenceZonePoints
        End Function
#End Region
    End Class
End Module
