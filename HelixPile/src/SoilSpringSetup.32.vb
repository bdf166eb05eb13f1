Partial Module SoilSpringSetup
    ''' <summary>
    ''' Active earth force on the wall between two nodes at a stage: the wall solver's integral of
    ''' the active pressures (Side 1 or less: active side, otherwise passive side springs).
    ''' </summary>
    Public Function Integrate_ActivePressures(ByRef solver As WallAnalysis.WallSolver, ByRef stage As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer, ByRef Side As Integer) As Double
        Return solver.ActiveLinearPressureThrust(stage, UpperNode, BottomNode, Side)
    End Function

    ''' <summary>
    ''' Force of the springs' pressures R between two nodes at a stage, integrated over the element
    ''' lengths as the solver's other thrusts are (Side 1 or less: active side springs, otherwise
    ''' passive side springs); inactive springs add nothing.
    ''' </summary>
    Public Function Integrate_PressuresR(ByRef solver As WallAnalysis.WallSolver, ByRef stage As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer, ByRef Side As Integer) As Double
        ' The sum starts at 0, so when UpperNode is not below BottomNode the loop never runs and
        ' the function returns 0.
        Dim result As Double
        With solver
            ' Each pass is one trapezoid: half the sum of the B spring's R at node j and the A
            ' spring's R at node j + 1, times the difference of the two ElementLengths values.
            For j As Integer = UpperNode To BottomNode - 1
                If Side <= 1 Then
                    ' In Visual Basic CInt(True) is -1 and CInt(False) is 0, so an active spring
                    ' adds -R and an inactive one adds nothing. Math.Abs then restores the sign.
                    ' For example, lengths 5 and 3 with both springs active and R of 10 and 20
                    ' give (5 - 3) * 0.5 * |-10 - 20| = 30.
                    result += (.RES.ElementLengths(j) - .RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(.ActiveSpringsB(j).R(stage) * CInt(.ActiveSpringsB(j).IsActive(stage)) + .ActiveSpringsA(j + 1).R(stage) * CInt(.ActiveSpringsA(j + 1).IsActive(stage)))
                Else
                    ' This is the same trapezoid sum, but over the passive A and B springs.
                    result += (.RES.ElementLengths(j) - .RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(.PassiveSpringsB(j).R(stage) * CInt(.PassiveSpringsB(j).IsActive(stage)) + .PassiveSpringsA(j + 1).R(stage) * CInt(.PassiveSpringsA(j + 1).IsActive(stage)))
                End If
            Next
        End With
        Return result
    End Function
    ''' <summary>
    ''' Sets the apparent earth pressures on the driving side of the wall for one stage. It finds
    ''' the excavation levels, reports the stresses at the bottom node, and works out the top and
    ''' bottom tapers. It then builds the pressures in one of four ways chosen by stageSettings.y.
    ''' Any other y value places no pressures.
    ''' </summary>
    Public Sub Drive_AdaptiveAparent(ByRef wallIndex As Integer, ByRef design As SummaryTableBuilder.DesignSection, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef solver As WallAnalysis.WallSolver, ByRef stageSettings As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByRef supports As List(Of SoilReinforcement.Support), ByVal boringData As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef stage As Integer, ByVal extraFlag As Boolean, ByRef basalFlag As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef clayFlag As Boolean, ByRef angle As Double, ByRef wall As WallAnalysis.RetainingWall, ByRef logFile As FileUtilities.LogFile, ByRef model As CountryLookup.ProjectModel)

        Dim ExcavBottomElev As Double
        Dim ExcavTopElev As Double
        Dim TopSupportElev As Double
        Dim BottomSupportElev As Double
        Dim ExcavHeight As Double
        Dim BottomStressY As Double
        Dim BasalValue As Double
        Dim BasalText As String
        Dim TopTaper As Double
        Dim BottomTaper As Double
        Dim asm As String = ""
        Dim BottomStressX As Double
        Dim RequiredValue As Double
        Dim BasalIndex As Double
        Dim ApparentPressure As Double
        Dim ActiveForce As Double
        Dim TargetForce As Double
        Dim TaperTopElev As Double
        Dim TaperBottomElev As Double
        Dim ClayRatio As Double

        If logFile IsNot Nothing Then logFile.WriteMSG(TextDecoder.Decode("", 63294))

        ' SetExcavationLevelsAndIndexes overwrites Side only when the two surface levels differ,
        ' so for equal levels Side keeps this starting value.
        Dim LayerTop As Integer = -1
        Dim BottomNode As Integer = BinaryResources.GetInt(1)
        Dim TopNode As Integer = BinaryResources.GetInt(1)
        Dim Side As Integer = BinaryResources.GetInt(1)
        Dim TempStr As String = TextDecoder.Decode("", 60591)

        report.Add_SimpleText(TextDecoder.Decode("", 63294))
        ' ExcavBottomElev and ExcavTopElev receive the lower and higher of the two surface levels,
        ' and ExcavHeight receives their difference. TopNode is the first node at or below the
        ' higher level and BottomNode the first at or below the lower one. The search for TopNode
        ' stops at BottomNode, so TopNode never comes after BottomNode.
        SetExcavationLevelsAndIndexes(stageSettings, solver, ExcavBottomElev, ExcavTopElev, ExcavHeight, Side, TopNode, BottomNode)

        ' When ExcavHeight equals the stored value, the sub skips the report and leaves every
        ' spring unchanged.
        If ExcavHeight <> BinaryResources.GetDouble(8) Then
            ' The two Side tests are complementary, so each side reads one horizontal and one
            ' vertical stress source at BottomNode.
            If Side <= BinaryResources.GetInt(1) Then
                BottomStressX = solver.AtRestV(BottomNode, wallIndex)
            Else
                BottomStressX = solver.ResultsRa(BottomNode, wallIndex)
            End If
            Select Case Side
                Case Is <= BinaryResources.GetInt(1)
                    BottomStressY = solver.AtRestT(BottomNode, wallIndex)
                Case Is > BinaryResources.GetInt(1)
                    BottomStressY = solver.AtRestU(BottomNode, wallIndex)
            End Select

            'build up the print statement now
            report.Add_SimpleText(TextDecoder.Decode("", 60182) & stageSettings.Name)
            report.Add_SimpleText(TextDecoder.Decode("", 62832) & CStr(Math.Round(ExcavHeight, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63297) & CStr(Math.Round(ExcavTopElev, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58513) & CStr(Math.Round(ExcavBottomElev, BinaryResources.GetInt(2))))
            report.Add_SimpleEqual(TextDecoder.Decode("", 59885) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62427), CStr(Math.Round(BottomStressY, BinaryResources.GetInt(2))), projectInfo.Grade & TextDecoder.Decode("", 59508))
            report.Add_SimpleEqual(TextDecoder.Decode("", 58794) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57848), CStr(Math.Round(BottomStressX, BinaryResources.GetInt(2))), projectInfo.Grade & TextDecoder.Decode("", 59508))

            ' Only supports lying strictly between the two excavation levels count. TopSupportElev
            ' gets the highest of them and BottomSupportElev the lowest. With none inside the
            ' band, TopSupportElev becomes ExcavBottomElev and BottomSupportElev becomes
            ' ExcavTopElev. With an empty list the call returns at once, so both stay at 0 and
            ' LayerTop stays at -1.
            GetTopBottomSupportElevations(supports, wallIndex, stage, TopSupportElev, BottomSupportElev, ExcavBottomElev, ExcavTopElev, LayerTop)

            ' Case 0 takes the tapers as fractions of the full cut height. The other case takes
            ' them as fractions of the distances to the outermost supports: for a top of 10, a
            ' bottom of 0, supports at 8 and 3 and u = v = 0.5, TopTaper is 1 and BottomTaper is
            ' 1.5. With no support in the band, the second case gives the same tapers as the
            ' first. A value matching neither case leaves both tapers at 0.
            Select Case stageSettings.t
                Case 0
                    TopTaper = ExcavHeight * stageSettings.u
                    BottomTaper = ExcavHeight * stageSettings.v
                Case BinaryResources.GetInt(0)
                    TopTaper = (ExcavTopElev - TopSupportElev) * stageSettings.u
                    BottomTaper = (BottomSupportElev - ExcavBottomElev) * stageSettings.v
            End Select
            ' These mark where full pressure begins and ends. In the example, full pressure runs
            ' from 9 down to 1.5.
            TaperTopElev = ExcavTopElev - TopTaper
            TaperBottomElev = ExcavBottomElev + BottomTaper

            Select Case stageSettings.y
                Case 0
                    ' The minimum pressures and minimum spring R are set first so that the
                    ' integrated active force includes them.
                    stageSettings.EquationSettings.SetMinActivePressures(solver, wallIndex, Side, stageSettings, design, stage, -1)
                    stageSettings.EquationSettings.SetSpringMinR(solver, wallIndex, Side, stageSettings, design, stage)
                    ActiveForce = Integrate_ActivePressures(solver, wallIndex, BinaryResources.GetInt(1), BottomNode, Side)
                    TargetForce = ActiveForce * stageSettings.z
                    ' With stored factor k, p = k·F / (k·H − TopTaper − BottomTaper). The tapers
                    ' shrink the effective height, so a larger pressure is needed to carry the
                    ' same force.
                    ApparentPressure = BinaryResources.GetDouble(11) * ActiveForce / (BinaryResources.GetDouble(11) * ExcavHeight - TopTaper - BottomTaper)
                    ' A uniform trapezoid is written first. The adaptive steps below then
                    ' overwrite the springs from TopNode to BottomNode.
                    Drive_PlaceTrapezoidalPressures(wallIndex, Side, solver, TopNode, BottomNode, ExcavHeight, TopTaper, BottomTaper, ApparentPressure)

                    Dim Upper As Integer = solver.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
                    Dim ContribFirst(Upper + BinaryResources.GetInt(0) - 1) As Double
                    Dim ContribSecond(Upper + BinaryResources.GetInt(0) - 1) As Double
                    ' ContribFirst and ContribSecond are reallocated inside the call.
                    ' BottomStressX enters as SLAR and ExcavHeight as Loading_m. With a correction
                    ' factor of 1.0 the factors are normalised: the segment-weighted sum of the B
                    ' value at each node and the A value at the next node, over the elevation step
                    ' and divided by the stored divisor, equals 1.
                    Drive_AdaptiveApparent_SetContributionFactors(solver, Side, stageSettings, wallIndex, TopNode, BottomNode, design, ContribFirst, ContribSecond, BottomStressX, ExcavHeight, 1.0, model.Sleeves)
                    Dim MaxFirst(Upper + BinaryResources.GetInt(0) - 1) As Double
                    Dim MaxSecond(Upper + BinaryResources.GetInt(0) - 1) As Double
                    ' Each node's peak pressure is ApparentPressure times its contribution factor.
                    Drive_Adaptive_SetMaxVals(ApparentPressure, MaxFirst, MaxSecond, TopNode, BottomNode, ContribFirst, ContribSecond)
                    Dim PressFirst(Upper + BinaryResources.GetInt(0) - 1) As Double
                    Dim PressSecond(Upper + BinaryResources.GetInt(0) - 1) As Double
                    ' Inside the excavation band, a node between TaperTopElev and ExcavTopElev is
                    ' scaled by (ExcavTopElev − EL) / TopTaper. A node between ExcavBottomElev and
                    ' TaperBottomElev is scaled by (EL − ExcavBottomElev) / BottomTaper. Both
                    ' scales are clamped to stored bounds, so for a top of 10 and a TopTaper of 1,
                    ' a node at 9.5 gets 0.5 before clamping. Nodes outside the band get 0.
                    Drive_SetApparentPressures(PressFirst, PressSecond, MaxFirst, MaxSecond, solver, TopNode, BottomNode, TopTaper, BottomTaper, TaperTopElev, TaperBottomElev, ExcavTopElev, ExcavBottomElev)
                    PassArrayPressuresToSide(Side, PressFirst, PressSecond, TopNode, BottomNode, solver, wallIndex, BinaryResources.GetInt(0) <> 0)
                    ' The force is measured only after the pressures are written, because
                    ' Integrate_PressuresR reads the springs' R values and not the arrays.
                    Dim AppliedForce As Double = Integrate_PressuresR(solver, wallIndex, TopNode, BottomNode, Side)

                    'scale the pressures so that they carry the target force
                    If TargetForce > BinaryResources.GetDouble(8) Then
                        ' For example, a target of 120 against an applied force of 100 gives a
                        ' factor of 1.2, which raises every pressure by 20%.
                        Dim ScaleFactor As Double = TargetForce / AppliedForce
                        GeometryHelpers.Array_Multiply(PressFirst, ScaleFactor)
                        GeometryHelpers.Array_Multiply(PressSecond, ScaleFactor)
                        ' The arrays were scaled after the first write, so they must be written to
                        ' the springs again for the scaling to take effect.
                        PassArrayPressuresToSide(Side, PressFirst, PressSecond, TopNode, BottomNode, solver, wallIndex, BinaryResources.GetInt(0) <> 0)
                    End If

                    If stageSettings.aa Then
                        ' This default stands if the basal calculation throws before ClayRatio is
                        ' reassigned.
                        ClayRatio = BinaryResources.GetDouble(3)
                        Try
                            BasalIndex = BasalFootingCalculator.Calculate_BasalFSIndex_Basic(wallIndex, solver, boringData, stageSettings, stageSettings, options, projectInfo, soilLayers, codeSet, design, BasalValue, basalFlag, BasalText, TempStr, BinaryResources.GetInt(0) <> 0, report, wall, model, stage)
                            report.Add_SimpleEqual(TextDecoder.Decode("", 57907), TextDecoder.Decode("", 61464), CStr(Math.Round(BasalIndex, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62042))
                            BasalText = TempStr & TextDecoder.Decode("", 58004) & CStr(Math.Round(BasalValue, BinaryResources.GetInt(2))) & projectInfo.Panel & TextDecoder.Decode("", 58174)
                            report.Add_SimpleEqual(TextDecoder.Decode("", 62626), TextDecoder.Decode("", 59700), CStr(Math.Round(BasalValue, BinaryResources.GetInt(2))), projectInfo.Panel & TextDecoder.Decode("", 59307))
                            RequiredValue = BasalIndex * BottomStressY / BinaryResources.GetDouble(445)
                            ' BottomStressY cancels here, so whenever it is nonzero ClayRatio
                            ' equals the stored divisor over BasalIndex.
                            ClayRatio = BottomStressY / RequiredValue
                            BasalText = BasalText & TempStr & TextDecoder.Decode("", 63121) & CStr(Math.Round(BasalIndex, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62624) & CStr(Math.Round(RequiredValue, BinaryResources.GetInt(2))) & projectInfo.Grade & TextDecoder.Decode("", 58174)
                            ' The ratio in this text is rounded to a whole number, while the
                            ' report line below keeps the stored number of digits.
                            BasalText = BasalText & TempStr & TextDecoder.Decode("", 59505) & CStr(Math.Round(ClayRatio))
                            report.Add_FractionTwoByOne(TextDecoder.Decode("", 62543), TextDecoder.Decode("", 59002), TextDecoder.Decode("", 57907), TextDecoder.Decode("", 61464), "", GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62427), "", TextDecoder.Decode("", 62721), "", "", CStr(Math.Round(RequiredValue, BinaryResources.GetInt(2))), projectInfo.Grade)
                            report.Add_TwoParameterFraction(TextDecoder.Decode("", 63594), TextDecoder.Decode("", 62948), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62427), TextDecoder.Decode("", 57709), TextDecoder.Decode("", 59002), CStr(Math.Round(ClayRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61266))
                        Catch ex As Exception
                            ' Any exception gives the fallback text and ratio. Report lines added
                            ' before the failure stay in the report, and the clay step below still
                            ' runs.
                            BasalText = TempStr & TextDecoder.Decode("", 57690)
                            ClayRatio = BinaryResources.GetDouble(60)
                            report.Add_SimpleEqual(TextDecoder.Decode("", 63283), TextDecoder.Decode("", 62948), TextDecoder.Decode("", 59724), TextDecoder.Decode("", 60193))
                        End Try
                        FHWA_SetUndrainedClaysPeck(wallIndex, solver, Side, stageSettings.mClay, stageSettings.Use50PerCentLimitStiffProfiles, asm, TextDecoder.Decode("", 60712), clayFlag, angle, report, TopTaper, BottomTaper, ClayRatio, model.Sleeves, model.GeneralInfo, stageSettings.gp)
                    End If
                    ' The Ka change and the below-subgrade step run whether or not the basal check
                    ' ran, so they can overwrite the springs set above.
                    MODIFY_WALLsprings_ChangeKa(stage, solver, wallIndex, design.SoilChanges, stageSettings, design.ProjectInfo.UnitSystem, soilLayers, design.ProjectInfo, BinaryResources.GetInt(1) <> 0, wall, BinaryResources.GetDouble(9))
                    Drive_Ka_BelowSubgrade(wallIndex, Side, solver)

                Case 1
                    Dim Upper As Integer = solver.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
                    Dim SoilPressFirst(Upper + BinaryResources.GetInt(0) - 1) As Double
                    Dim SoilPressSecond(Upper + BinaryResources.GetInt(0) - 1) As Double
                    ' Each node's pressure is the wet or dry layer pressure of its spring's soil,
                    ' scaled by ExcavHeight. This mode does no force matching.
                    Drive_AdaptivePass_SoilPressFromM(solver, Side, stageSettings, wallIndex, TopNode, BottomNode, design, SoilPressFirst, SoilPressSecond, ExcavHeight, model.Sleeves)
                    Dim ApparentFirst(Upper + BinaryResources.GetInt(0) - 1) As Double
                    Dim ApparentSecond(Upper + BinaryResources.GetInt(0) - 1) As Double
                    ' The same taper limits as in mode 0 shape these layer pressures before they
                    ' are written.
                    Drive_SetApparentPressures(ApparentFirst, ApparentSecond, SoilPressFirst, SoilPressSecond, solver, TopNode, BottomNode, TopTaper, BottomTaper, TaperTopElev, TaperBottomElev, ExcavTopElev, ExcavBottomElev)
                    PassArrayPressuresToSide(Side, ApparentFirst, ApparentSecond, TopNode, BottomNode, solver, wallIndex, BinaryResources.GetInt(0) <> 0)

                Case 2
                    ' In this mode the pressure comes from stageSettings.ab and a power of
                    ' ExcavHeight, again divided by the height less the weighted tapers.
                    ApparentPressure = stageSettings.ab * ExcavHeight ^ BinaryResources.GetDouble(11) / (ExcavHeight - BinaryResources.GetDouble(17) * TopTaper - BinaryResources.GetDouble(17) * BottomTaper)
                    report.Add_SimpleText(TextDecoder.Decode("", 61855))
                    Drive_PlaceTrapezoidalPressures(wallIndex, Side, solver, TopNode, BottomNode, ExcavHeight, TopTaper, BottomTaper, ApparentPressure)

                Case 3
                    report.Add_SimpleText(TextDecoder.Decode("", 61129))
                    report.Add_TwoParameterAdd(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63286), CStr(Math.Round(BinaryResources.GetDouble(9) - stageSettings.KaKoRatio, BinaryResources.GetInt(3))) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60762), CStr(Math.Round(stageSettings.KaKoRatio, BinaryResources.GetInt(3))) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57959), TextDecoder.Decode("", 62129), TextDecoder.Decode("", 63294))
                    ' The Ka change and the Ka/Ko blend must come before the minimum pressures are
                    ' set and before integrating, because the force is read from the resulting
                    ' spring R values.
                    MODIFY_WALLsprings_ChangeKa(stage, solver, wallIndex, design.SoilChanges, stageSettings, design.ProjectInfo.UnitSystem, soilLayers, design.ProjectInfo, BinaryResources.GetInt(1) <> 0, wall, BinaryResources.GetDouble(9))
                    Drive_KaKo(wallIndex, solver, Side, stageSettings.KaKoRatio)
                    stageSettings.EquationSettings.SetMinActivePressures(solver, wallIndex, Side, stageSettings, design, stage, -1)
                    stageSettings.EquationSettings.SetSpringMinR(solver, wallIndex, Side, stageSettings, design, stage)
                    ' Unlike mode 0, this mode integrates the springs' R values rather than the
                    ' solver's active pressures.
                    ActiveForce = Integrate_PressuresR(solver, wallIndex, BinaryResources.GetInt(1), BottomNode, Side)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 58253), TextDecoder.Decode("", 59283), CStr(Math.Round(ActiveForce, model.GeneralInfo.ai)), model.GeneralInfo.b)
                    ' This uses the same trapezoid relation as mode 0, applied to the blended
                    ' force.
                    ApparentPressure = BinaryResources.GetDouble(11) * ActiveForce / (BinaryResources.GetDouble(11) * ExcavHeight - TopTaper - BottomTaper)
                    report.Add_FractionOneByTwo(TextDecoder.Decode("", 58021), TextDecoder.Decode("", 61745), TextDecoder.Decode("", 57571), TextDecoder.Decode("", 59283), "", TextDecoder.Decode("", 62478), TextDecoder.Decode("", 58076), "", TextDecoder.Decode("", 57565), TextDecoder.Decode("", 59452), "", CStr(Math.Round(ApparentPressure, BinaryResources.GetInt(2))), model.GeneralInfo.c)
                    Drive_PlaceTrapezoidalPressures(wallIndex, Side, solver, TopNode, BottomNode, ExcavHeight, TopTaper, BottomTaper, ApparentPressure)
            End Select
        End If

    End Sub

End Module
