Partial Module SoilSpringSetup

    ''' <summary>
    ''' Runs one design step of the conventional method for one wall, mutating solver and stg in
    ''' place. It works in a fixed order, and each stage reads what the earlier ones wrote: settle
    ''' the driving side, place water and seismic pressures, build driving pressures, build
    ''' resisting pressures, apply the code factors, and then solve the wall as a cantilever, a
    ''' single-support wall or a multi-support wall. After the solution it runs the sliding, bearing
    ''' and embedment checks, fixes up displacements, and updates the support design.
    ''' </summary>
    Public Sub Conventional_Method(stage As Integer _
                 , ByRef solver As WallAnalysis.WallSolver _
                 , ByRef stg As StageListHelpers.StageSettings _
                 , ByRef supports As List(Of SoilReinforcement.Support) _
                 , options As FlowBoundaryHelpers.AnalysisOptions _
                 , ByRef boring As BoringHelpers.Boring _
                 , ByRef info As ProjectInfoHelper.ProjectInfo2 _
                 , wallIndex As Integer _
                 , ByRef soilLayers As List(Of EarthPressure.SoilLayer2) _
                 , ByRef codeSet As SoilCodeDefaults.SoilCodeSet _
                 , ByRef section As SummaryTableBuilder.DesignSection _
                 , ByRef txtStatus As Object _
                 , otherWall As Integer _
                 , ByRef loadCase As Integer _
                 , ByRef codeCase As Integer _
                 , ByRef message As String _
                 , ByRef errorFlag As Boolean _
                 , ByRef report As FormulaFormatting.FractionBuilder _
                 , ByRef mainForm As HelixPile.FormMainNew _
                 , ByRef retWall As WallAnalysis.RetainingWall _
                 , ByRef wallInfo As WallDesign.Wall _
                 , ByRef logFile As FileUtilities.LogFile _
                 , ByRef project As CountryLookup.ProjectModel _
                 )

        Dim idx As Integer
        Dim auxIndex As Integer
        Dim rightUpper As Integer
        Dim supportMessage As String = Nothing
        Dim fsSource As String = Nothing
        Dim driveSide As Integer
        Dim resistSide As Integer
        Dim activeAlpha As Double
        Dim passiveAlpha As Double
        Dim pressuresSet As Boolean
        Dim slopeFlag As Boolean
        Dim impactText As String = Nothing
        Dim fsText As String = Nothing
        Dim supportCount As Integer
        Dim axialLoads As Double() = Nothing
        Dim steppedFlag As Boolean
        Dim indent As String
        Dim wallFS As Double
        Dim effectFS As Double
        Dim activeSolved As Boolean
        Dim hasActiveAlpha As Boolean
        Dim hasPassiveAlpha As Boolean
        Dim activeSet As Boolean
        Dim passiveSet As Boolean
        Dim ratios3D As WallAnalysis2.AnalysisSettings
        Dim netWater As Boolean
        Dim fsDrive As Double
        Dim fsResist As Double
        Dim actionFactorB As Double
        Dim actionFactorA As Double
        Dim fsBelow As Double
        Dim activeSupports As Integer
        Dim embedDepth As Double
        Dim impactFactor As Double
        Dim lowerWall As Integer
        Dim upperWall As Integer
        Dim excNode As Integer

        ' isSelectedCase is passed on to the active and passive slope checks and to the 3D ratio
        ' setup, so that they know whether this load case is the one selected in UnitConversions.
        Dim isSelectedCase As Boolean = False
        If loadCase = UnitConversions.SelectedLoadCase Then
            isSelectedCase = True
        End If
        ' UnitConversions.ProjectName acts as a shared status string for the whole step. It is
        ' overwritten again and again and pushed to txtStatus through Update_TXTbox, so any other
        ' code that reads it sees only the last text written here.
        UnitConversions.ProjectName = "Design Case, Step " & stage & " ("

        If logFile IsNot Nothing Then
            logFile.WriteMSG(TextDecoder.Decode("", 60548) & UnitConversions.ProjectName)
        End If

        ' The report heading depends on the layout: one form for a single wall, and in a two-wall
        ' section a separate form for wall index 0, wall index 1 and any higher index (which also
        ' prints the index).
        If Not section.UseRightWall Then
            report.Add_SimpleText("Design Case, Step " & stage & TextDecoder.Decode("", 59862) & stg.Name & TextDecoder.Decode("", 60178))
        Else
            Select Case wallIndex
                Case 0
                    report.Add_SimpleText("Design Case, Step " & stage & TextDecoder.Decode("", 59862) & stg.Name & TextDecoder.Decode("", 61328))
                Case 1
                    report.Add_SimpleText("Design Case, Step " & stage & TextDecoder.Decode("", 59862) & stg.Name & TextDecoder.Decode("", 60619))
                Case Else
                    report.Add_SimpleText("Design Case, Step " & stage & TextDecoder.Decode("", 59862) & stg.Name & TextDecoder.Decode("", 57920) & wallIndex & TextDecoder.Decode("", 63176))
            End Select
        End If

        report.Add_SimpleText(TextDecoder.Decode("", 57647))
        report.Add_SimpleText(TextDecoder.Decode("", 61856))
        ' The spacing values from wallInfo and the elevation from retWall are echoed to the report
        ' rounded to 3 decimals, before the stage is checked for validity.
        report.Add_SimpleEqual(TextDecoder.Decode("", 63408), TextDecoder.Decode("", 62730), CStr(Math.Round(wallInfo.S, 3)), info.Panel & TextDecoder.Decode("", 60050))
        report.Add_SimpleText(TextDecoder.Decode("", 62249))
        report.Add_SimpleEqual(TextDecoder.Decode("", 63408), TextDecoder.Decode("", 63740), CStr(Math.Round(wallInfo.Sact, 3)), info.Panel & TextDecoder.Decode("", 57986))
        report.Add_SimpleEqual(TextDecoder.Decode("", 63408), TextDecoder.Decode("", 57500), CStr(Math.Round(wallInfo.Spass, 3)), info.Panel & TextDecoder.Decode("", 63078))
        report.Add_SimpleEqual(TextDecoder.Decode("", 63408), TextDecoder.Decode("", 57735), CStr(Math.Round(wallInfo.S, 3)), info.Panel & TextDecoder.Decode("", 60388))
        If retWall.UseElPass Then
            report.Add_SimpleEqual(TextDecoder.Decode("", 59958), TextDecoder.Decode("", 63407), CStr(Math.Round(retWall.ELpass, 3)), section.ProjectInfo.Panel)
        End If

        ' ResultScale is reset before the validity check, so an invalid stage still leaves it set
        ' to the GetDouble(8) value.
        stg.ResultScale = BinaryResources.GetDouble(8)
        indent = TextDecoder.Decode("", 61592)
        ' An invalid stage ends the step here, right after the report heading. No pressures,
        ' solution or checks are produced, and the solver arrays for this stage keep whatever they
        ' held before.
        If Not stg.IsValid Then
            report.Add_SimpleText(TextDecoder.Decode("", 57974))
            Return
        End If

        ' wallFS and effectFS both start at the GetDouble(9) value. The code-case wall FS is
        ' tested after the stage wall FS, so when both flags are set the code case wins, and
        ' fsSource labels whichever one was applied last.
        wallFS = BinaryResources.GetDouble(9)
        effectFS = BinaryResources.GetDouble(9)
        If stg.UseWallFS Then
            wallFS = stg.FS_STR_Wall
            fsSource = TextDecoder.Decode("", 63698)
        End If
        If codeSet.Cases(codeCase).UseWallFS Then
            wallFS = codeSet.Cases(codeCase).F_Wall
            fsSource = TextDecoder.Decode("", 58210)
        End If
        ' The wall factor is reported only when it differs from the GetDouble(9) value, so an
        ' override equal to that value prints nothing.
        If wallFS <> BinaryResources.GetDouble(9) Then
            report.Add_SimpleEqual(fsSource & TextDecoder.Decode("", 63601), TextDecoder.Decode("", 62585), CStr(Math.Round(wallFS, 3)), TextDecoder.Decode("", 57647))
        End If
        ' effectFS later scales the wall moments and shears, after every solution path has run. A
        ' value at or below GetDouble(8) is replaced by the default, so a zero or negative LEM
        ' multiplier can never wipe out or flip the results.
        If codeSet.Cases(codeCase).UseGlobalMultiplierInLEM Then
            effectFS = codeSet.Cases(codeCase).FS_EffectActionsLEM
        End If
        If effectFS <= BinaryResources.GetDouble(8) Then
            effectFS = BinaryResources.GetDouble(9)
        End If

        ' These flags are per-call state. activeSet and passiveSet record whether the alpha-based
        ' routines already built pressures; later steps use them to decide whether to initialise
        ' from scratch or only to adjust.
        activeSolved = False
        activeSet = False
        passiveSet = False
        ratios3D = New WallAnalysis2.AnalysisSettings()
        ' IsCalculated is cleared here. Because the 3D spring adjustment further down requires it
        ' to be True, that adjustment only runs when some routine called during this step
        ' recalculates the water.
        stg.WaterCalculation.IsCalculated = False
        ' slopeFlag goes True for drive method 0, drive method 8, or a method equal to GetInt(20),
        ' and NoSlopeCheck always turns it back off. It is only read by the active slope solution
        ' and the surcharge-from-wedge step.
        If stg.DriveMethod = 0 Then
            slopeFlag = True
        End If
        If stg.DriveMethod = 8 Then
            slopeFlag = True
        End If
        If stg.DriveMethod = 0 Then
            slopeFlag = True
        End If
        If stg.DriveMethod = BinaryResources.GetInt(20) Then
            slopeFlag = True
        End If
        If stg.NoSlopeCheck Then
            slopeFlag = False
        End If

        ' bb and bc hold, for this stage, the node indices returned by Find_iExc and Find_iSur. bb
        ' is reused below as the excavation node for the slope checks, the surcharge height, the
        ' embedment depth and the below-excavation factor.
        solver.RES.bb(stage) = WallDesign.Find_iExc(solver, stg)
        solver.RES.bc(stage) = WallDesign.Find_iSur(solver, stg)

        ' DrivingSide returns the driving side. A result of 0 means it could not decide; the code
        ' then defaults to -1 and, in a two-wall section, settles the side by comparing ground
        ' elevations.
        driveSide = DrivingSide(stage, solver, stg, section.Walls(0).Stages(stage), options, boring, info.UnitSystem, soilLayers, codeSet, section, wallIndex, errorFlag, retWall, project)
        If driveSide = 0 Then
            driveSide = -1
            If section.UseRightWall Then
                Select Case wallIndex
                    Case 0
                        ' For wall 0 this compares the first point of wall 1's right surface with
                        ' the first point of wall 0's left surface. If the right ground is at or
                        ' below the left ground, the left side (-1) drives; otherwise the right
                        ' side (1) drives.
                        If section.Walls(1).Stages(stage).RightSurface(0).Y <= section.Walls(0).Stages(stage).LeftSurface(0).Y Then
                            driveSide = -1
                        Else
                            driveSide = 1
                        End If
                    Case 1
                        ' For wall 1 it compares the last points of wall 0's left and right
                        ' surfaces. For example, a left Y of 10 and a right Y of 12 gives 10 < 12,
                        ' so driveSide becomes 1; equal elevations give -1.
                        auxIndex = section.Walls(0).Stages(stage).LeftSurface.GetUpperBound(0)
                        rightUpper = section.Walls(0).Stages(stage).RightSurface.GetUpperBound(0)
                        If section.Walls(0).Stages(stage).LeftSurface(auxIndex).Y < section.Walls(0).Stages(stage).RightSurface(rightUpper).Y Then
                            driveSide = 1
                        Else
                            driveSide = -1
                        End If
                    Case Else
                        ' Walls beyond index 1 apply the same end-point comparison to the stage of
                        ' the wall just before them (wallIndex - 1).
                        auxIndex = section.Walls(wallIndex - 1).Stages(stage).LeftSurface.GetUpperBound(0)
                        rightUpper = section.Walls(wallIndex - 1).Stages(stage).RightSurface.GetUpperBound(0)
                        If section.Walls(wallIndex - 1).Stages(stage).LeftSurface(auxIndex).Y < section.Walls(wallIndex - 1).Stages(stage).RightSurface(rightUpper).Y Then
                            driveSide = 1
                        Else
                            driveSide = -1
                        End If
                End Select
            End If
        End If

        ' resistSide is set as the opposite of driveSide only when driveSide is -1 or 1. Any other
        ' value returned by DrivingSide leaves resistSide at its default of 0.
        If driveSide = -1 Then
            resistSide = 1
        End If
        If driveSide = 1 Then
            resistSide = -1
        End If

        If driveSide = -1 Then
            If logFile IsNot Nothing Then logFile.WriteMSG(indent & TextDecoder.Decode("", 60768))
            If logFile IsNot Nothing Then logFile.WriteMSG(indent & TextDecoder.Decode("", 60519))
            report.Add_SimpleText(TextDecoder.Decode("", 62687))
            report.Add_SimpleText(TextDecoder.Decode("", 58984))
        End If
        If driveSide = 1 Then
            If logFile IsNot Nothing Then logFile.WriteMSG(indent & TextDecoder.Decode("", 62514))
            If logFile IsNot Nothing Then logFile.WriteMSG(indent & TextDecoder.Decode("", 62120))
            report.Add_SimpleText(TextDecoder.Decode("", 62577))
            report.Add_SimpleText(TextDecoder.Decode("", 63584))
        End If
        ' The chosen side is stored on the stage so that routines receiving only stg can read it.
        stg.DR_Side = driveSide

        ' Water pressures always use code case 0 factors, whatever codeCase is. Any exception is
        ' swallowed, so a failure leaves the wall's water pressures as they were and the step
        ' carries on.
        netWater = StageArrayUtils.UseNetWaterMethod(stg, codeSet.Cases(0))
        Try
            FlowBoundaryHelpers.Place_NetWaterPressuresToWall(stage, section.Walls(wallIndex).Settings, driveSide, codeSet.Cases(0).F_WaterDR, codeSet.Cases(0).F_WaterRES, netWater)
        Catch ex As Exception
        End Try

        UnitConversions.ProjectName = "Design Case, Step " & stage & " ("
        UnitConversions.ProjectName &= TextDecoder.Decode("", 60366)
        If logFile IsNot Nothing Then logFile.WriteMSG(indent & TextDecoder.Decode("", 60377))
        Try
            UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
        Catch ex As Exception
        End Try

        ' Both seismic increments are reset on every call, so a stage with no seismic factor, or a
        ' wall whose seismic step is skipped, carries no values over from an earlier run.
        stg.SeismicEs = BinaryResources.GetDouble(8)
        stg.SeismicEr = BinaryResources.GetDouble(8)
        ' Seismic pressure runs only when case 0's F_EQ differs from GetDouble(8). In a two-wall
        ' section, footing index 1 skips wall 1 and footing index 2 skips wall 0, so only one of
        ' the two walls gets the seismic load.
        If codeSet.Cases(0).F_EQ <> BinaryResources.GetDouble(8) Then
            message = ""
            Dim skipSeismic As Boolean = False
            If section.UseRightWall Then
                Select Case section.FootingIndex
                    Case 1
                        If wallIndex = 1 Then skipSeismic = True
                    Case 2
                        If wallIndex = 0 Then skipSeismic = True
                End Select
            End If
            If Not skipSeismic Then
                SeismicCalculations.EquilibriumSolver.Calculate_Seismic_Pres(stage, driveSide, solver, stg, section.Walls(wallIndex).GroundWater, section.Geometry, boring, codeSet, False, message, True, False, section, wallIndex, errorFlag, soilLayers, indent & TextDecoder.Decode("", 61980), True, report, logFile, project)
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(message)
                End If
                message = ""
            End If
        End If

        ' The boolean argument picks which surface of stg is examined. The active and passive
        ' lookups pass opposite flags for the same driving side, so each one reads the ground on
        ' its own side of the wall.
        If driveSide <= 0 Then
            hasActiveAlpha = SingleStageSurfaceAlpha(activeAlpha, stg, True)
        Else
            hasActiveAlpha = SingleStageSurfaceAlpha(activeAlpha, stg, False)
        End If
        ' An invalid stage forces the alpha path on, but the active-wedge option is applied
        ' afterwards and always switches it off, so that option takes precedence.
        If Not stg.IsValid Then
            report.Add_SimpleText(TextDecoder.Decode("", 62869))
            hasActiveAlpha = True
        End If
        If stg.WedgeSettingsData.UseActiveWedge Then
            hasActiveAlpha = False
        End If

        ' The active pressures are chosen here. With a surface alpha that differs from
        ' GetDouble(8), the Ka-with-alpha routines build them; otherwise the ElseIf below decides
        ' whether the wedge slope solution is used instead.
        Dim runActiveWedge As Boolean = False
        If hasActiveAlpha And (activeAlpha = BinaryResources.GetDouble(8)) = False Then
            If stg.WedgeSettingsData.UseActiveWedge Then
                If driveSide = 1 Then
                    UnitConversions.ProjectName = TextDecoder.Decode("", 62105) & stage
                    report.Add_SimpleText(UnitConversions.ProjectName)
                    UnitConversions.ProjectName &= TextDecoder.Decode("", 60476)
                    Try
                        UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(indent & UnitConversions.ProjectName)
                        End If
                    Catch ex As Exception
                    End Try
                    runActiveWedge = True
                ElseIf driveSide = -1 Then
                    UnitConversions.ProjectName = TextDecoder.Decode("", 58575) & stage
                    report.Add_SimpleText(UnitConversions.ProjectName)
                    UnitConversions.ProjectName &= TextDecoder.Decode("", 60476)
                    Try
                        UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(indent & UnitConversions.ProjectName)
                        End If
                    Catch ex As Exception
                    End Try
                    runActiveWedge = True
                End If
            End If

            ' The order matters: Ka with alpha and wall friction first, then the anisotropic
            ' discrete adjustment, then the clay minimum, each working on the springs left by the
            ' one before. The status and report text show activeAlpha scaled by
            ' GetDouble(90)/GetDouble(10) and rounded to 3 decimals. Setting activeSet stops
            ' SetupActiveEarthPressuresInitial from overwriting this result later.
            If Not runActiveWedge Then
                UnitConversions.ProjectName = TextDecoder.Decode("", 60929) & Math.Round(activeAlpha * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 3) & TextDecoder.Decode("", 63294) & stage
                report.Add_SimpleText(UnitConversions.ProjectName)
                UnitConversions.ProjectName &= TextDecoder.Decode("", 60476)
                Try
                    UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                    If logFile IsNot Nothing Then
                        logFile.WriteMSG(indent & UnitConversions.ProjectName)
                    End If
                Catch ex As Exception
                End Try
                activeSet = True
                ' Retaining-wall tie-rod angles are set only for the primary wall of the call,
                ' that is, when no other wall index is given (otherWall < 0).
                If retWall.UseRT_Wall And otherWall < 0 Then
                    WallStressCalculator.Set_RT_Wall_Angles(section.Walls(wallIndex).TieRods, solver, retWall)
                End If
                message = ""
                Dim isMseMethod As Boolean = False
                ' isMseMethod is True only for a drive method equal to GetInt(28). The same test
                ' is used at the end of the step for the MSE support force update.
                If stg.DriveMethod = BinaryResources.GetInt(28) Then
                    isMseMethod = True
                End If
                Drive_Ka_Alpha_DFR(stage, solver, stg, driveSide, activeAlpha, 0, False, True, message, indent & TextDecoder.Decode("", 61980), report, retWall, project.Sleeves, project.GeneralInfo, isMseMethod)
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(message)
                End If
                message = ""
                SetupActiveEarthPressuresAnisotropicDiscrete(stage, soilLayers, stg, retWall, solver, activeAlpha, driveSide, codeSet, project.GeneralInfo)
                message = ""
                Drive_ShMIN_Clays(stage, solver, driveSide, stg, boring, True, soilLayers, codeSet, message, indent, report, project.GeneralInfo)
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(message)
                End If
                message = ""
            End If
        ElseIf (hasActiveAlpha And Math.Round(activeAlpha, 3) = BinaryResources.GetDouble(8)) = False Then
            runActiveWedge = True
        End If

        ' The wedge slope solution runs for wall 0 with its own stage passed twice. For walls 1
        ' and up it runs only in a two-wall section, and wall 0's stage is passed as the
        ' reference. Other combinations leave activeSolved False, and that flag feeds the
        ' surcharge and vertical impact steps.
        If runActiveWedge Then
            If wallIndex = 0 Then
                UnitConversions.ProjectName = TextDecoder.Decode("", 58532) & stage & TextDecoder.Decode("", 60476)
                Try
                    UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                    If logFile IsNot Nothing Then
                        logFile.WriteMSG(indent & UnitConversions.ProjectName)
                    End If
                Catch ex As Exception
                End Try
                activeSolved = CBool(Check_Slope_Active_Solution(stage, solver, options, BinaryResources.GetDouble(9), stg, stg, driveSide, solver.RES.bb(stage), info.UnitSystem, soilLayers, codeSet, section, txtStatus, errorFlag, mainForm, isSelectedCase, slopeFlag, retWall, logFile, project, wallIndex))
            ElseIf (wallIndex < 1) = False And section.UseRightWall Then
                UnitConversions.ProjectName = TextDecoder.Decode("", 58192) & stage & TextDecoder.Decode("", 60476)
                Try
                    UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                    If logFile IsNot Nothing Then
                        logFile.WriteMSG(indent & UnitConversions.ProjectName)
                    End If
                Catch ex As Exception
                End Try
                activeSolved = CBool(Check_Slope_Active_Solution(stage, solver, options, BinaryResources.GetDouble(9), stg, section.Walls(0).Stages(stage), driveSide, solver.RES.bb(stage), info.UnitSystem, soilLayers, codeSet, section, txtStatus, errorFlag, mainForm, isSelectedCase, slopeFlag, retWall, logFile, project, wallIndex))
            End If
        End If

        ' 3D ratios are skipped for section shape 2. ratios3D filled here is the same object used
        ' later to adjust the soil springs.
        If stg.Use3DRatios And (section.ShapeType = 2) = False Then
            Set3D_AnalysisRatios(stage, stg, solver, section, soilLayers, ratios3D, driveSide, isSelectedCase, boring, stg.WaterCalculation, mainForm, txtStatus, loadCase, wallIndex, logFile, False, project)
        End If

        ' If no alpha routine has built the active pressures, the initial setup builds them now.
        ' Otherwise only PassSpringSaToSaInitial is called, so the alpha-based springs are kept.
        ' Either way, activeSet is True after this block.
        If Not activeSet Then
            SetupActiveEarthPressuresInitial(stage, section, driveSide, solver, stg, message, indent, report, retWall, wallIndex, txtStatus, soilLayers, logFile, project.Sleeves)
            activeSet = True
        Else
            PassSpringSaToSaInitial(stage, solver, driveSide)
        End If

        ' Surcharges derived from the wedge solution are added only when FootingCount lies in the
        ' range from GetInt(20) to GetInt(20) + 2 inclusive. activeSolved tells the routine
        ' whether the active wedge actually ran.
        Select Case section.FootingCount
            Case BinaryResources.GetInt(20) To BinaryResources.GetInt(20) + 2
                CalculateSurchargesFromWedgeSolution(activeSolved, stage, solver, options, BinaryResources.GetDouble(9), stg, section.Walls(0).Stages(stage), driveSide, solver.RES.bb(stage), info.UnitSystem, soilLayers, codeSet, section, txtStatus, errorFlag, mainForm, isSelectedCase, slopeFlag, retWall, logFile, project, wallIndex, True)
        End Select

        ' VB gives And a higher precedence than Or, so this condition reads as DriveMethod = 0 Or
        ' (DriveMethod = GetInt(20) And activeSet = False).
        If stg.DriveMethod = 0 Or stg.DriveMethod = BinaryResources.GetInt(20) And activeSet = False Then
            message = ""
            Drive_ShMIN_Clays(stage, solver, driveSide, stg, boring, True, soilLayers, codeSet, message, indent, report, project.GeneralInfo)
            If logFile IsNot Nothing Then
                logFile.WriteMSG(message)
            End If
            message = ""
            ' The equation-based minimum active pressures and minimum spring values are applied in
            ' both branches only when the option is on and Type > 0. Later they are applied again
            ' without any condition, after the surcharge steps.
            If stg.EquationSettings.OptApplyToActivePressures And stg.EquationSettings.Type > 0 Then
                stg.EquationSettings.SetMinActivePressures(solver, stage, driveSide, stg, section, wallIndex, -1)
                stg.EquationSettings.SetSpringMinR(solver, stage, driveSide, stg, section, wallIndex)
            End If
        Else
            If stg.EquationSettings.OptApplyToActivePressures And stg.EquationSettings.Type > 0 Then
                stg.EquationSettings.SetMinActivePressures(solver, stage, driveSide, stg, section, wallIndex, -1)
                stg.EquationSettings.SetSpringMinR(solver, stage, driveSide, stg, section, wallIndex)
            End If

            ' Drive method 1 goes straight to the at-rest path. Methods 3, 13, 15, 16 and 17 also
            ' fall back to at-rest when the last left-surface point and the first right-surface
            ' point have the same Y, that is, when the ground is level across the wall.
            Dim useAtRest As Boolean = (stg.DriveMethod = 1)
            If Not useAtRest Then
                Select Case stg.DriveMethod
                    ' For method 8 the at-rest pressures and their wedge recheck are built first.
                    ' The springs are then adjusted for the Ka changes, and finally Drive_KaKo
                    ' combines the result using stg.KaKoFactor.
                    Case 8
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(indent & TextDecoder.Decode("", 62666) & stage)
                        End If
                        Drive_Ko(stage, solver, driveSide)
                        message = ""
                        RecheckSKo_ForWedgeSolution(stage, driveSide, solver, stg, message, indent)
                        MODIFY_WALLsprings_ChangeKa(wallIndex, solver, stage, section.SoilChanges, stg, section.ProjectInfo.UnitSystem, soilLayers, section.ProjectInfo, False, retWall, BinaryResources.GetDouble(9))
                        Drive_KaKo(stage, solver, driveSide, stg.KaKoFactor)
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(message)
                        End If
                        message = ""

                    ' Method 3 builds a trapezoidal pressure from the stage's own multiplier and
                    ' heights, and honours the stage's wall friction flag.
                    Case 3
                        If stg.LeftSurface(stg.LeftSurface.GetUpperBound(0)).Y = stg.RightSurface(0).Y Then
                            message = ""
                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(indent & TextDecoder.Decode("", 62932) & stage)
                            End If
                            report.Add_SimpleText(TextDecoder.Decode("", 61627))
                            useAtRest = True
                        Else
                            message = ""
                            Drive_Ka_Trap(stage, solver, driveSide, stg.Drive_Ka_Mult, stg.Drive_Ka_Htri, stg.Drive_Ka_HtriBot, stg.UseWallFRA, stg, boring, soilLayers, codeSet, activeSet, message, indent, report, section, wallIndex, retWall, True, project.Sleeves)
                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(message)
                            End If
                            message = ""
                            pressuresSet = True
                        End If

                    ' Method 15 sets EquationSettings.Type to 7 on the stage itself, so the later
                    ' minimum-pressure calls work with type 7. It uses fixed resource values for
                    ' the trapezoid and then limits the wall's DFRP to at most GetDouble(288).
                    Case 15
                        If stg.LeftSurface(stg.LeftSurface.GetUpperBound(0)).Y = stg.RightSurface(0).Y Then
                            message = ""
                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(indent & TextDecoder.Decode("", 63153) & stage)
                            End If
                            report.Add_SimpleText(TextDecoder.Decode("", 61627))
                            useAtRest = True
                        Else
                            message = ""
                            stg.EquationSettings.Type = 7
                            Drive_Ka_Trap(stage, solver, driveSide, BinaryResources.GetDouble(52), BinaryResources.GetDouble(97), BinaryResources.GetDouble(8), stg.UseWallFRA, stg, boring, soilLayers, codeSet, activeSet, message, indent, report, section, wallIndex, retWall, True, project.Sleeves)
                            section.Walls(wallIndex).MyWall.DFRP = Math.Min(section.Walls(wallIndex).MyWall.DFRP, BinaryResources.GetDouble(288))
                            report.Add_SimpleText(TextDecoder.Decode("", 62712) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61745))
                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(message)
                            End If
                            message = ""
                            pressuresSet = True
                        End If

                    ' Peck pressures receive hasActiveAlpha and activeAlpha, so the sloped-surface
                    ' result found earlier still affects this method.
                    Case 2
                        message = ""
                        Drive_Peck(stage, solver, driveSide, stg.mClay, stg.Use50PerCentLimitStiffProfiles, message, indent & TextDecoder.Decode("", 61980), hasActiveAlpha, activeAlpha, report, project.Sleeves, project.GeneralInfo, stg.PeckOptions)
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(message)
                        End If
                        pressuresSet = True

                    ' surchargeHeight is the elevation difference between the surface node bc and
                    ' the excavation node bb. For example, EL(bc) = 100 and EL(bb) = 92 give 8.
                    ' Drive_TwoStepUser runs only when the method also equals GetInt(23);
                    ' otherwise only the clay minimum is applied.
                    Case 5, 12
                        Dim surchargeHeight As Double = solver.RES.EL(solver.RES.bc(stage)) - solver.RES.EL(solver.RES.bb(stage))
                        message = ""
                        Select Case stg.DriveMethod
                            Case 5
                                Drive_TwoStep(stage, driveSide, solver, stg, options, surchargeHeight, message, indent, report, project.GeneralInfo)
                            Case BinaryResources.GetInt(23)
                                Drive_TwoStepUser(stage, driveSide, solver, stg, options, surchargeHeight, message, indent, report, project.GeneralInfo)
                        End Select
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(message)
                        End If
                        message = ""
                        Drive_ShMIN_Clays(stage, solver, driveSide, stg, boring, False, soilLayers, codeSet, message, indent, report, project.GeneralInfo)
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(message)
                        End If
                        message = ""

                    ' For methods 6, 14, 7 and 10 any exception is swallowed. pressuresSet becomes
                    ' True only when the call finishes, so a failed call also blocks the 3D spring
                    ' adjustment.
                    Case 6
                        Try
                            FHWA_PRESSURES(stage, section, info, solver, stg, options, supports, boring, soilLayers, codeSet, wallIndex, activeSet, errorFlag, report, hasActiveAlpha, activeAlpha, driveSide, retWall, logFile, project)
                            pressuresSet = True
                        Catch ex As Exception
                        End Try

                    Case 14
                        Try
                            AASHTO_TEMP_WORKS_PRESSURES(stage, section, info, solver, stg, options, supports, boring, soilLayers, codeSet, wallIndex, activeSet, errorFlag, report, hasActiveAlpha, activeAlpha, driveSide, retWall, logFile, project)
                            pressuresSet = True
                        Catch ex As Exception
                        End Try

                    Case 7
                        Try
                            Drive_AdaptiveAparent(stage, section, info, solver, stg, options, supports, boring, soilLayers, codeSet, wallIndex, activeSet, errorFlag, report, hasActiveAlpha, activeAlpha, retWall, logFile, project)
                            pressuresSet = True
                        Catch ex As Exception
                        End Try

                    Case 10
                        Try
                            Call New WallAnalysisHelpers.WallAnalyzer().Analyze(solver, wallIndex, driveSide, stage, section, stg, supportMessage, hasActiveAlpha, activeAlpha, report, soilLayers, retWall, project.Sleeves, project)
                            pressuresSet = True
                        Catch ex As Exception
                        End Try

                    ' Method 11 leaves pressuresSet False, so the 3D spring adjustment is skipped
                    ' for it.
                    Case 11
                        EarthPressureModule.EarthPressureCalculator.SetEarthPressures(stage, solver, section, wallIndex, stg, report, project.Walls, driveSide, soilLayers, retWall, project)

                    ' Method 13 uses a trapezoid built only from resource values, with wall
                    ' friction off. It then adds the minimum surcharge from ExcavationSurcharge,
                    ' and explicitly leaves pressuresSet False.
                    Case 13
                        If stg.LeftSurface(stg.LeftSurface.GetUpperBound(0)).Y = stg.RightSurface(0).Y Then
                            message = ""
                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(indent & TextDecoder.Decode("", 59764) & stage)
                            End If
                            report.Add_SimpleText(TextDecoder.Decode("", 63291))
                            useAtRest = True
                        Else
                            message = ""
                            report.Add_SimpleText(TextDecoder.Decode("", 60777))
                            Drive_Ka_Trap(stage, solver, driveSide, BinaryResources.GetDouble(444), BinaryResources.GetDouble(85), BinaryResources.GetDouble(97), False, stg, boring, soilLayers, codeSet, activeSet, message, indent, report, section, wallIndex, retWall, True, project.Sleeves)
                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(message)
                            End If
                            message = ""
                            pressuresSet = False
                            report.Add_SimpleText(TextDecoder.Decode("", 61062))
                            ExcavationSurcharge.NYC_DEP_MinSurcharge(stg, solver, stage, info, soilLayers, retWall)
                        End If

                    Case 16
                        If stg.LeftSurface(stg.LeftSurface.GetUpperBound(0)).Y = stg.RightSurface(0).Y Then
                            message = ""
                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(indent & TextDecoder.Decode("", 57511) & stage)
                            End If
                            report.Add_SimpleText(TextDecoder.Decode("", 60758))
                            useAtRest = True
                        Else
                            message = ""
                            Drive_Schabel1982(stage, section, info, solver, stg, options, supports, boring, soilLayers, codeSet, wallIndex, activeSet, errorFlag, report, hasActiveAlpha, activeAlpha, retWall, logFile, project)
                        End If

                    ' Method 17 sets plain Ka pressures first, then hands over to the MSE
                    ' coherent-and-stiffness routine, which reads section.Supports2 and codeCase.
                    Case 17
                        If stg.LeftSurface(stg.LeftSurface.GetUpperBound(0)).Y = stg.RightSurface(0).Y Then
                            message = ""
                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(indent & TextDecoder.Decode("", 62851) & stage)
                            End If
                            report.Add_SimpleText(TextDecoder.Decode("", 58449))
                            useAtRest = True
                        Else
                            Drive_Ka(stage, solver, driveSide)
                            MseCalculator.DriveMSE_CoherentAndStiffnessMethod(stage, section, section.ProjectInfo, solver, stg, options, section.Supports2, boring, soilLayers, codeSet, wallIndex, activeSet, errorFlag, report, hasActiveAlpha, activeAlpha, retWall, logFile, project, False, BinaryResources.GetDouble(9), codeCase, True)
                        End If

                    Case 18
                        Drive_FluidPressures(stage, solver, driveSide, stg)
                End Select
            End If

            ' The at-rest path is shared by method 1 and every level-ground fallback above. It
            ' builds the at-rest pressures and rechecks them against the wedge solution, logging
            ' whatever message the recheck collected.
            If useAtRest Then
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(indent & TextDecoder.Decode("", 62666) & stage)
                End If
                Drive_Ko(stage, solver, driveSide)
                message = ""
                RecheckSKo_ForWedgeSolution(stage, driveSide, solver, stg, message, indent)
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(message)
                End If
                message = ""
            End If
        End If

        ' Springs are scaled by the 3D pressure ratios only when the drive method reported its
        ' pressures, 3D ratios are on, and the water calculation has both elevations and a fresh
        ' result from this step.
        If (pressuresSet And stg.Use3DRatios) AndAlso (stg.WaterCalculation.Elevations IsNot Nothing And stg.WaterCalculation.IsCalculated) Then
            ratios3D.AdjustSoilSpringsFor3DpressRat(solver, stage, stg.WaterCalculation, driveSide)
        End If

        ' Once the driving pressures are in place, the vertical impact stresses and the compactor
        ' roller surcharges are added. The equation minimums are applied last so that they act on
        ' the combined pressures.
        MseCalculator.CalculateVerticalImpactStressesWithLogic(solver, stg, stage, section, codeSet, codeCase, impactText, driveSide, False, BinaryResources.GetDouble(9), wallIndex, soilLayers, retWall, boring, section.FootingCount, True, activeSolved, retWall, logFile, project)
        CompactorCalculations.SurchargeCalculator.CalculateCompactorSurchargesRollerLoad(stg.LayerCodeList, stage, solver, stg, driveSide, BinaryResources.GetDouble(9))
        stg.EquationSettings.SetMinActivePressures(solver, stage, driveSide, stg, section, wallIndex, -1)
        stg.EquationSettings.SetSpringMinR(solver, stage, driveSide, stg, section, wallIndex)

        ' This block runs only in a two-wall section when otherWall is a real, different wall. It
        ' transfers stresses from otherWall onto this wall. The impact factor is always computed
        ' with the lower index as the first wall; for example, otherWall 2 and wallIndex 1 give
        ' lower 1 and upper 2.
        If section.UseRightWall AndAlso ((otherWall < 0) = False And (otherWall = wallIndex) = False) Then
            UnitConversions.ProjectName = "Design Case, Step " & stage & TextDecoder.Decode("", 59690)
            UnitConversions.ProjectName = UnitConversions.ProjectName & TextDecoder.Decode("", 63147) & otherWall & TextDecoder.Decode("", 59862) & section.MyWall(otherWall).Name
            UnitConversions.ProjectName = UnitConversions.ProjectName & TextDecoder.Decode("", 60101) & wallIndex & TextDecoder.Decode("", 59862) & section.Walls(wallIndex).MyWall.Name & TextDecoder.Decode("", 60476)
            report.Add_SimpleText(TextDecoder.Decode("", 57647))
            report.Add_SimpleText(TextDecoder.Decode("", 60701) & otherWall & TextDecoder.Decode("", 59862) & section.MyWall(otherWall).Name & TextDecoder.Decode("", 60101) & wallIndex & TextDecoder.Decode("", 59862) & section.Walls(wallIndex).MyWall.Name)
            Try
                UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(indent & UnitConversions.ProjectName)
                End If
            Catch ex As Exception
            End Try

            message = ""
            lowerWall = Math.Min(otherWall, wallIndex)
            upperWall = Math.Max(otherWall, wallIndex)
            impactFactor = MseCalculator.SteppedWalls_ImpactFactor(stage, section.Walls(lowerWall).MyWall, section.Walls(upperWall).MyWall, section.Walls(lowerWall).Stages(stage), section.Walls(upperWall).Stages(stage), steppedFlag, message, indent, True, report, section.ProjectInfo)
            If message <> "" AndAlso logFile IsNot Nothing Then
                logFile.WriteMSG(message)
            End If
            message = ""
            MseCalculator.SetImpactStresses_MyWToW2(stage, section.Walls(otherWall).Settings, section.Walls(wallIndex).Settings, section.Walls(otherWall).Stages(stage), stg, driveSide, impactFactor, message, indent, True, report, section.ProjectInfo)
            If message <> "" AndAlso logFile IsNot Nothing Then
                logFile.WriteMSG(message)
            End If
            message = ""

            ' When the other wall is a retaining wall, its impact and bearing surcharge is added.
            ' Pile group effects are added only if that wall is active in this stage.
            If section.MyWall(otherWall).UseRT_Wall Then
                WallStressCalculator.CALC_RT_Wall_ImpactSurchargeBearing(stage, section.Walls(otherWall).TieRods, section.Walls(wallIndex).Settings, stg, wallIndex, section, section.Walls(wallIndex).MyWall, project)
                If section.WallIsActive(stage, otherWall) Then
                    FootingPileAnalysis.PileGroupLoadCalculator.CalculateAbutmentPileEffectsOnWall(section.Walls(otherWall).TieRods, stg, stage, section, codeSet, codeCase, message, driveSide, False, BinaryResources.GetDouble(9), otherWall, wallIndex, soilLayers, section.Walls(wallIndex).Settings, section.Walls(wallIndex).MyWall, logFile, project)
                End If
            End If
        End If

        ' Drive method 4 applies the custom pressures after the impact and minimum-pressure steps,
        ' so these steps run before it on the same springs.
        If stg.DriveMethod = 4 Then
            report.Add_SimpleText(TextDecoder.Decode("", 60002))
            Drive_Custom(stage, driveSide, solver, stg)
        End If

        ' The below-subgrade method changes the driving pressures under the excavation. Method 2
        ' adjusts the springs for Ka and applies Ka plus the clay minimum, 1 sets them to zero, 3
        ' uses the user-defined slope method, and 4 applies the NYC DEP form. Any other value
        ' leaves them as built.
        Select Case stg.BelowSubgradeMethod
            Case 2
                report.Add_SimpleText(TextDecoder.Decode("", 61096))
                MODIFY_WALLsprings_ChangeKa(wallIndex, solver, stage, section.SoilChanges, stg, section.ProjectInfo.UnitSystem, soilLayers, section.ProjectInfo, False, retWall, BinaryResources.GetDouble(9))
                Drive_Ka_BelowSubgrade(stage, driveSide, solver)
                message = ""
                Drive_ShMIN_Clays(stage, solver, driveSide, stg, boring, False, soilLayers, codeSet, message, indent, report, project.GeneralInfo)
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(message)
                End If
                message = ""
            Case 1
                report.Add_SimpleText(TextDecoder.Decode("", 59757))
                Drive_Zero_BelowSubgrade(stage, driveSide, solver)
            Case 3
                report.Add_SimpleText(TextDecoder.Decode("", 59359))
                Drive_UserDefinedSlopeMethod(stage, driveSide, solver, stg, section, True, report)
            Case 4
                report.Add_SimpleText(TextDecoder.Decode("", 60649))
                MODIFY_WALLsprings_ChangeKa(wallIndex, solver, stage, section.SoilChanges, stg, section.ProjectInfo.UnitSystem, soilLayers, section.ProjectInfo, False, retWall, BinaryResources.GetDouble(9))
                SetActBelowExcNYCDEP(solver, stage, activeAlpha, driveSide, stg, retWall)
                message = ""
                Drive_ShMIN_Clays(stage, solver, driveSide, stg, boring, False, soilLayers, codeSet, message, indent, report, section.ProjectInfo)
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(message)
                End If
                message = ""
        End Select

        ' A drive method equal to GetInt(20) finally scales the Ka pressures by Drive_Ka_Mult.
        ' message is not filled in between, so the second log write records an empty string.
        If stg.DriveMethod = BinaryResources.GetInt(20) Then
            If logFile IsNot Nothing Then
                logFile.WriteMSG(indent & TextDecoder.Decode("", 57934) & stage)
            End If
            message = ""
            Drive_KaMult(stage, solver, driveSide, stg.Drive_Ka_Mult)
            If logFile IsNot Nothing Then
                logFile.WriteMSG(message)
            End If
            message = ""
        End If

        ' The passive side uses the flag opposite to the one used for the active side with the
        ' same driving side.
        If driveSide <= 0 Then
            hasPassiveAlpha = SingleStageSurfaceAlpha(passiveAlpha, stg, False)
        Else
            hasPassiveAlpha = SingleStageSurfaceAlpha(passiveAlpha, stg, True)
        End If
        ' An invalid stage forces the alpha path on. Otherwise the passive-wedge option turns it
        ' off, so the wedge branch below can only be reached through an invalid stage.
        If Not stg.IsValid Then
            report.Add_SimpleText(TextDecoder.Decode("", 60814))
            hasPassiveAlpha = True
        ElseIf stg.WedgeSettingsData.UsePassiveWedge Then
            hasPassiveAlpha = False
        End If

        ' checkPassiveSolution stays True unless the alpha path runs without a passive wedge while
        ' CheckPassiveSlope is off. This includes the case where the alpha condition below is not
        ' met at all.
        Dim checkPassiveSolution As Boolean = True
        If hasPassiveAlpha Then
            Dim passiveWedge As Boolean = False
            Dim inclined As Boolean = False
            If Not retWall.UseRT_Wall Then
                inclined = retWall.WallIsInclined
            End If
            ' Passive pressures come from the alpha routines when the alpha differs from
            ' GetDouble(8), when the stage uses seismic, or when a non-retaining wall is inclined.
            If (passiveAlpha = BinaryResources.GetDouble(8)) = False Or stg.EQ_Use Or inclined Then
                ' A passive wedge is used only in a two-wall section, and only for wall 0
                ' resisting on side 1 or wall 1 resisting on side -1. Every other combination
                ' falls through to the Kp-with-alpha path.
                If stg.WedgeSettingsData.UsePassiveWedge And section.UseRightWall Then
                    If resistSide = 1 And wallIndex = 0 Then
                        UnitConversions.ProjectName = TextDecoder.Decode("", 60916) & stage & TextDecoder.Decode("", 60476)
                        report.Add_SimpleText(TextDecoder.Decode("", 61355))
                        Try
                            UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(indent & UnitConversions.ProjectName)
                            End If
                        Catch ex As Exception
                        End Try
                        passiveWedge = True
                    ElseIf resistSide = -1 And wallIndex = 1 Then
                        UnitConversions.ProjectName = TextDecoder.Decode("", 63724) & stage & TextDecoder.Decode("", 60476)
                        report.Add_SimpleText(TextDecoder.Decode("", 62083))
                        Try
                            UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(indent & UnitConversions.ProjectName)
                            End If
                        Catch ex As Exception
                        End Try
                        passiveWedge = True
                    End If
                End If

                If Not passiveWedge Then
                    UnitConversions.ProjectName = TextDecoder.Decode("", 62841) & stage & TextDecoder.Decode("", 60476)
                    report.Add_SimpleText(TextDecoder.Decode("", 58497) & stg.Name)
                    Try
                        UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(indent & UnitConversions.ProjectName)
                        End If
                    Catch ex As Exception
                    End Try
                    passiveSet = True
                    ' auxIndex is reused to carry PassiveMethod into Resist_Kp_Alpha_DFR. Methods
                    ' 0 to 6 each print a report line; any other value prints nothing but is still
                    ' passed on.
                    auxIndex = stg.PassiveMethod
                    Select Case stg.PassiveMethod
                        Case 0
                            report.Add_SimpleText(TextDecoder.Decode("", 62021))
                        Case 1
                            report.Add_SimpleText(TextDecoder.Decode("", 63136))
                        Case 2
                            report.Add_SimpleText(TextDecoder.Decode("", 60938))
                        Case 3
                            report.Add_SimpleText(TextDecoder.Decode("", 61235))
                        Case 4
                            report.Add_SimpleText(TextDecoder.Decode("", 60536))
                        Case 5
                            report.Add_SimpleText(TextDecoder.Decode("", 58518))
                        Case 6
                            report.Add_SimpleText(TextDecoder.Decode("", 61607))
                    End Select
                    ' message is pre-filled with a heading and passed ByRef, so the routine
                    ' appends its own text after it, and the combined text is logged once.
                    message = TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 63509) & stage & TextDecoder.Decode("", 60476)
                    Resist_Kp_Alpha_DFR(stage, solver, stg, driveSide, passiveAlpha, auxIndex, False, True, message, indent & TextDecoder.Decode("", 61980), codeSet, report, retWall, project.Sleeves, project.GeneralInfo)
                    SetupPassiveEarthPressuresAnisotropicDiscrete(stage, soilLayers, stg, retWall, solver, passiveAlpha, resistSide, codeSet, project.GeneralInfo)
                    If logFile IsNot Nothing Then
                        logFile.WriteMSG(message)
                    End If
                    message = ""
                End If
            End If
            If Not passiveWedge AndAlso Not stg.CheckPassiveSlope Then
                checkPassiveSolution = False
            End If
        Else
            ' With no passive alpha, only status and log text are produced here. The passive slope
            ' check still runs below, because checkPassiveSolution stays True.
            UnitConversions.ProjectName = "Design Case, Step " & stage & TextDecoder.Decode("", 59690)
            UnitConversions.ProjectName &= TextDecoder.Decode("", 61852)
            Try
                UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
            Catch ex As Exception
            End Try
            UnitConversions.ProjectName = TextDecoder.Decode("", 62553)
            If logFile IsNot Nothing Then
                logFile.WriteMSG(TextDecoder.Decode("", 60548) & UnitConversions.ProjectName)
            End If
        End If

        ' The passive slope check mirrors the active one: wall 0 passes its own stage twice, while
        ' walls from index 1 up, in a two-wall section, pass wall 0's stage. It uses resistSide
        ' and GetDouble(60) where the active check used driveSide and GetDouble(9).
        If checkPassiveSolution Then
            If wallIndex = 0 Then
                UnitConversions.ProjectName = TextDecoder.Decode("", 58381) & stage & TextDecoder.Decode("", 60476)
                UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                report.Add_SimpleText(TextDecoder.Decode("", 61760))
                Check_Slope_Passive_Solution(stage, solver, options, BinaryResources.GetDouble(60), stg, stg, resistSide, solver.RES.bb(stage), info.UnitSystem, soilLayers, codeSet, section, errorFlag, txtStatus, mainForm, isSelectedCase, retWall, project, wallIndex, hasPassiveAlpha)
            ElseIf (wallIndex < 1) = False And section.UseRightWall Then
                UnitConversions.ProjectName = TextDecoder.Decode("", 59464) & stage & TextDecoder.Decode("", 60476)
                report.Add_SimpleText(TextDecoder.Decode("", 63045))
                Try
                    UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                    If logFile IsNot Nothing Then
                        logFile.WriteMSG(indent & UnitConversions.ProjectName)
                    End If
                Catch ex As Exception
                End Try
                Check_Slope_Passive_Solution(stage, solver, options, BinaryResources.GetDouble(60), stg, section.Walls(0).Stages(stage), resistSide, solver.RES.bb(stage), info.UnitSystem, soilLayers, codeSet, section, errorFlag, txtStatus, mainForm, isSelectedCase, retWall, project, wallIndex, hasPassiveAlpha)
            End If
        End If

        If logFile IsNot Nothing Then
            logFile.WriteMSG(TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 60056))
        End If

        ' Cohesion softening is applied before any resist method adjusts the passive springs.
        If stg.UseCohesionSoftening Then
            report.Add_SimpleText(TextDecoder.Decode("", 58857) & Math.Round(stg.SofteningDepth, 3) & info.Panel & TextDecoder.Decode("", 62111))
            Resist_Passive_SofteningCohesion(solver, stage, resistSide, stg, retWall, section.ProjectInfo)
        End If

        ' For resist method 1, springs already built by the alpha path are only adjusted for the
        ' Kp changes. If no passive pressures exist yet, the block below builds them from scratch
        ' first.
        If stg.ResistMethod = 1 And passiveSet Then
            MODIFY_WALLsprings_ChangeKp(wallIndex, solver, stage, section.SoilChanges, stg, section.ProjectInfo.UnitSystem, soilLayers, section.ProjectInfo, True, retWall, BinaryResources.GetDouble(9))
        End If

        If stg.ResistMethod = 1 And passiveSet = False Then
            UnitConversions.ProjectName = "Design Case, Step " & stage & TextDecoder.Decode("", 57843)
            UnitConversions.ProjectName &= TextDecoder.Decode("", 61259)
            Try
                UnitConversions.Update_TXTbox(txtStatus, UnitConversions.ProjectName)
                If txtStatus IsNot Nothing Then
                    ' Late-bound CallByName on txtStatus sets one member to another member's
                    ' sub-value minus one. If txtStatus lacks those members, the Try swallows the
                    ' error.
                    CallByName(txtStatus, TextDecoder.Decode("", 57849), CallType.Let, CallByName(CallByName(txtStatus, TextDecoder.Decode("", 61119), CallType.Get), TextDecoder.Decode("", 61794), CallType.Get) - 1)
                End If
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 60581))
                End If
            Catch ex As Exception
            End Try

            ' Plain Kp is applied first, and wall friction is then recalculated. A retaining wall,
            ' or an inclined wall, uses the routine that takes the wall geometry into account. An
            ' ordinary wall recalculates only when UseWallFRP is set.
            Resist_Kp(stage, solver, resistSide)
            If Not retWall.UseRT_Wall Then
                If stg.UseWallFRP Or retWall.WallIsInclined Then
                    If retWall.WallIsInclined Then
                        message = ""
                        Resist_ReCALC_WallFriction_With_Bwall(stage, resistSide, solver, stg, retWall, logFile)
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(indent & TextDecoder.Decode("", 59914))
                        End If
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(message)
                        End If
                    Else
                        message = ""
                        Resist_ReCALC_WallFriction(stage, resistSide, solver, stg, indent & TextDecoder.Decode("", 61980), message, codeSet, True, report, retWall, project.Sleeves, project.GeneralInfo)
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(indent & TextDecoder.Decode("", 59505))
                        End If
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(message)
                        End If
                    End If
                End If
            Else
                Resist_ReCALC_WallFriction_With_Bwall(stage, resistSide, solver, stg, retWall, logFile)
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(indent & TextDecoder.Decode("", 61479))
                End If
            End If
            MODIFY_WALLsprings_ChangeKp(wallIndex, solver, stage, section.SoilChanges, stg, section.ProjectInfo.UnitSystem, soilLayers, section.ProjectInfo, True, retWall, BinaryResources.GetDouble(9))
        End If

        ' Method 0 applies at-rest pressures with the GetDouble(9) multiplier, 2 with Resist_Ko_M,
        ' 3 divides Kp by Resist_KpDIV, 4 is custom and 5 is the user-defined slope. Method 1 was
        ' handled above, and any other value changes nothing here.
        Select Case stg.ResistMethod
            Case 0
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(indent & TextDecoder.Decode("", 59163))
                End If
                Resist_Ko(stage, solver, BinaryResources.GetDouble(9), resistSide)
                RecheckSKo_ForWedgeSolution(stage, resistSide, solver, stg, message, indent)
            Case 2
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(indent & TextDecoder.Decode("", 61598) & stg.Resist_Ko_M)
                End If
                Resist_Ko(stage, solver, stg.Resist_Ko_M, resistSide)
                RecheckSKo_ForWedgeSolution(stage, resistSide, solver, stg, message, indent)
            Case 3
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(indent & TextDecoder.Decode("", 62999) & stg.Resist_KpDIV)
                End If
                report.Add_SimpleEqual(TextDecoder.Decode("", 60084), TextDecoder.Decode("", 58810), CStr(Math.Round(stg.Resist_KpDIV, 3)), TextDecoder.Decode("", 57647))
                Resist_KpDIV(stage, solver, resistSide, stg.Resist_KpDIV)
                ' Under method 3, wall friction is recalculated only when the alpha path did not
                ' already build the passive pressures. The spring adjustment then receives
                ' Resist_KpDIV instead of the default factor.
                If retWall.UseRT_Wall = False And passiveSet = False Then
                    If stg.UseWallFRP Then
                        message = ""
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(indent & TextDecoder.Decode("", 63417))
                        End If
                        Resist_ReCALC_WallFriction(stage, resistSide, solver, stg, indent & TextDecoder.Decode("", 61980), message, codeSet, True, report, retWall, project.Sleeves, project.GeneralInfo)
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(message)
                        End If
                    End If
                ElseIf retWall.UseRT_Wall And passiveSet = False Then
                    If logFile IsNot Nothing Then
                        logFile.WriteMSG(indent & TextDecoder.Decode("", 57754))
                    End If
                    Resist_ReCALC_WallFriction_With_Bwall(stage, resistSide, solver, stg, retWall, logFile)
                End If
                MODIFY_WALLsprings_ChangeKp(wallIndex, solver, stage, section.SoilChanges, stg, section.ProjectInfo.UnitSystem, soilLayers, section.ProjectInfo, True, retWall, stg.Resist_KpDIV)
            Case 4
                Resist_Custom(stage, resistSide, solver, stg)
            Case 5
                Resist_UserDefinedSlopeMethod(stage, resistSide, solver, stg, section, True, report)
        End Select

        If logFile IsNot Nothing Then
            logFile.WriteMSG(TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 58203))
        End If
        ' The clay minimum for the resisting side is passed driveSide, not resistSide, so the
        ' routine itself decides the side from the driving side.
        Resist_ShMIN_Clays(stage, solver, driveSide, stg, boring, False, soilLayers, codeSet, section, errorFlag, wallInfo, retWall, project)

        ' The passive depth cut-off and the maximum passive pressure cap are applied after every
        ' resist method, so they limit the final passive springs.
        If stg.IgnorePassiveOverDepth Then
            Resist_Kp_IgnorePassiveOverDepth(solver, stage, driveSide, stg, stg.IgnoredPassiveDepth, True, report, project.GeneralInfo)
        End If

        If stg.UseMaxPassivePressure Then
            If logFile IsNot Nothing Then
                logFile.WriteMSG(TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 57812) & Math.Round(stg.PassiveMaxPressure, 3) & info.Grade)
            End If
            report.Add_SimpleEqual(TextDecoder.Decode("", 59883) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57902), CStr(Math.Round(stg.PassiveMaxPressure, 3)), info.Grade)
            Resist_LimitMaxPressure(stage, solver, resistSide, stg.PassiveMaxPressure)
        End If

        ' Both factors always come from code case 0. fsResist is GetDouble(9) divided by F_RES,
        ' and an F_RES of zero gives an infinite Double here rather than an exception.
        fsDrive = codeSet.Cases(0).F_DriveEarth
        fsResist = BinaryResources.GetDouble(9) / codeSet.Cases(0).F_RES
        actionFactorA = BinaryResources.GetDouble(9)
        actionFactorB = BinaryResources.GetDouble(9)
        fsBelow = BinaryResources.GetDouble(9)

        Dim fsReported As Boolean = False
        ' With custom factors, drive method 0 uses FS_DriveActive and method 1 uses
        ' FS_DriveAtRest. Otherwise, for an accidental combination or an Su profile, only the part
        ' below the excavation is scaled, by fsBelow = FS_DriveActive / fsDrive; for example, 1.3
        ' / 1.0 gives 1.3.
        If codeSet.Cases(0).UseCustomFS_DriveActive Then
            If stg.DriveMethod = 0 Then
                fsDrive = codeSet.Cases(0).FS_DriveActive
                fsText = TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 60048)
                fsText = fsText & indent & TextDecoder.Decode("", 57988) & fsDrive & TextDecoder.Decode("", 60476)
                fsText = fsText & indent & TextDecoder.Decode("", 61011) & codeSet.Cases(0).F_RES & TextDecoder.Decode("", 63020) & Math.Round(fsResist) & TextDecoder.Decode("", 60476)
                fsText = fsText & indent & TextDecoder.Decode("", 58838)
                If fsDrive <> BinaryResources.GetDouble(9) Then
                    report.Add_SimpleEqual(TextDecoder.Decode("", 57639), TextDecoder.Decode("", 58245), CStr(Math.Round(fsDrive, 3)), TextDecoder.Decode("", 62986))
                End If
                If fsResist <> BinaryResources.GetDouble(9) Then
                    report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57639), TextDecoder.Decode("", 59434), TextDecoder.Decode("", 62302), "", "", TextDecoder.Decode("", 60513), TextDecoder.Decode("", 61545), "", CStr(Math.Round(fsResist, 3)), TextDecoder.Decode("", 57915), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(codeSet.Cases(0).F_RES, 3))
                End If
                fsReported = True
            ElseIf stg.DriveMethod = 1 Then
                fsDrive = codeSet.Cases(0).FS_DriveAtRest
                fsText = TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 63590)
                fsText = fsText & indent & TextDecoder.Decode("", 62973) & fsDrive & TextDecoder.Decode("", 60476)
                fsText = fsText & indent & TextDecoder.Decode("", 61011) & codeSet.Cases(0).F_RES & TextDecoder.Decode("", 63020) & Math.Round(fsResist) & TextDecoder.Decode("", 60476)
                fsText = fsText & indent & TextDecoder.Decode("", 58838)
                If fsDrive <> BinaryResources.GetDouble(9) Then
                    report.Add_SimpleEqual(TextDecoder.Decode("", 57639), TextDecoder.Decode("", 58245), CStr(Math.Round(fsDrive, 3)), TextDecoder.Decode("", 57534))
                End If
                If fsResist <> BinaryResources.GetDouble(9) Then
                    report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57639), TextDecoder.Decode("", 59434), TextDecoder.Decode("", 62302), "", "", TextDecoder.Decode("", 60513), TextDecoder.Decode("", 61545), "", CStr(Math.Round(fsResist, 3)), TextDecoder.Decode("", 57915), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(codeSet.Cases(0).F_RES, 3))
                End If
                fsReported = True
            ElseIf codeSet.Cases(0).UseAccidentalCombination Or section.UseSuProfile Then
                fsBelow = codeSet.Cases(0).FS_DriveActive / fsDrive
                If fsBelow <> BinaryResources.GetDouble(9) Then
                    report.Add_SimpleText(TextDecoder.Decode("", 63162))
                    report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57639), TextDecoder.Decode("", 58551), TextDecoder.Decode("", 61283), TextDecoder.Decode("", 60620), "", TextDecoder.Decode("", 60513), TextDecoder.Decode("", 62363), "", CStr(Math.Round(fsBelow, 3)), TextDecoder.Decode("", 62644), Math.Round(codeSet.Cases(0).FS_DriveActive, 3), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(fsDrive, 3))
                End If
            End If
        End If

        ' The generic factor text is built and logged only when neither custom branch reported,
        ' and only when one of the factors differs from GetDouble(9).
        If Not fsReported Then
            If (fsDrive = BinaryResources.GetDouble(9)) = False Or (fsResist = BinaryResources.GetDouble(9)) = False Then
                fsText = TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 60511)
                fsText = fsText & indent & TextDecoder.Decode("", 58560) & fsDrive & TextDecoder.Decode("", 60476)
                fsText = fsText & indent & TextDecoder.Decode("", 61011) & codeSet.Cases(0).F_RES & TextDecoder.Decode("", 63020) & Math.Round(fsResist) & TextDecoder.Decode("", 60476)
                fsText = fsText & indent & TextDecoder.Decode("", 58838)
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(fsText)
                End If
            End If
        End If

        ' The factors are applied to all earth pressures first. When fsBelow is not the default,
        ' the driving pressures below the excavation node are multiplied again. excNode is clamped
        ' at 0 so that a negative bb starts at the top node.
        Conventional_ApplyActionToEarthPressures(solver, stage, driveSide, fsDrive, fsResist, actionFactorA, actionFactorB, True, stg.MyXML, section.ProjectInfo)
        If fsBelow <> BinaryResources.GetDouble(9) Then
            excNode = solver.RES.bb(stage)
            excNode = Math.Max(excNode, 0)
            Conventional_MultiplDrivingPressuresBelowNode(solver, stage, driveSide, fsBelow, excNode, True, stg.MyXML, section.ProjectInfo)
        End If

        ' For retaining walls the solver's spacings (Spacing, Sact, Spass and Swater) are all
        ' forced to GetDouble(9) before the result spacings are set for the section.
        If retWall.UseRT_Wall Then
            If solver.Spacing = BinaryResources.GetDouble(8) Then
                solver.Spacing = BinaryResources.GetDouble(9)
                solver.Sact = BinaryResources.GetDouble(9)
                solver.Spass = BinaryResources.GetDouble(9)
            End If
            solver.Spacing = BinaryResources.GetDouble(9)
            solver.Sact = BinaryResources.GetDouble(9)
            solver.Spass = BinaryResources.GetDouble(9)
            solver.Swater = BinaryResources.GetDouble(9)
        End If
        section.SetWallResultSpacings(project.Walls)
        WallStressCalculator.RT_Wall_SetNanToZero(solver, stage, retWall)

        ' For a single wall the count is simply supports.Count - 1, so an empty list gives -1
        ' whatever the supports' activity. In a two-wall section the count starts at -1 and adds
        ' each active support attached to this wall, so one support gives 0. Any exception also
        ' gives -1, which selects the cantilever solution.
        Try
            If Not section.UseRightWall Then
                activeSupports = supports.Count - 1
            Else
                activeSupports = -1
                For idx = 0 To supports.Count - 1
                    If supports(idx).IsActive(stage) AndAlso (supports(idx).WallIndex = wallIndex Or supports(idx).WallIndexEnd = wallIndex) Then
                        activeSupports = activeSupports + 1
                    End If
                Next
            End If
        Catch ex As Exception
            activeSupports = -1
        End Try

        ' For retaining walls StageCount is replaced with the stem index from ReturnRTstem. The
        ' cantilever copies below use it as the node whose results fill the nodes under the stem.
        If retWall.UseRT_Wall Then
            solver.StageCount = section.ReturnRTstem(retWall, wallIndex, solver)
        End If

        ' With no supports the wall is solved as a cantilever. For a retaining wall, every node
        ' after the stem takes the stem node's moment and shear; for example, StageCount 5 and
        ' NodeCount 20 copy node 5 into nodes 6 to 20. ShearJ receives the ShearI value.
        If activeSupports = -1 Then
            Cantilever_Conventional(stage, solver, stg, section.Walls(0).Stages(stage), options, boring, driveSide, resistSide, info.UnitSystem, wallIndex, soilLayers, codeSet, section, False, BinaryResources.GetDouble(9), message, txtStatus, errorFlag, indent, True, report, mainForm, False, retWall, logFile, project)
            If retWall.UseRT_Wall Then
                For idx = Math.Min(solver.StageCount + 1, solver.NodeCount()) To solver.NodeCount()
                    solver.RES.Moment(idx, stage) = solver.RES.Moment(Math.Max(solver.StageCount, 0), stage)
                    solver.RES.ShearI(idx, stage) = solver.RES.ShearI(Math.Max(solver.StageCount, 0), stage)
                    solver.RES.ShearJ(idx, stage) = solver.RES.ShearI(Math.Max(solver.StageCount, 0), stage)
                Next
            End If
        Else
            ' An ordinary wall counts as supported as soon as any active support is attached. For
            ' a retaining wall, piles are flagged IsPile and skipped, tiedowns are skipped, and
            ' only another kind of support counts. IsPile is updated only for the supports
            ' examined before the loop exits.
            Dim solveSupported As Boolean = False
            For idx = 0 To supports.Count - 1
                If supports(idx).IsActive(stage) AndAlso (supports(idx).WallIndex = wallIndex Or supports(idx).WallIndexEnd = wallIndex) Then
                    If Not retWall.UseRT_Wall Then
                        solveSupported = True
                        Exit For
                    End If
                    If WallStressCalculator.SupportIsPile(stage, section.Walls(wallIndex).TieRods, wallIndex, supports(idx), False) Then
                        supports(idx).IsPile = True
                    Else
                        supports(idx).IsPile = False
                        If Not WallStressCalculator.SupportIsTiedown(stage, section.Walls(wallIndex).TieRods, wallIndex, supports(idx), False) Then
                            solveSupported = True
                            Exit For
                        End If
                    End If
                End If
            Next

            ' If only piles or tiedowns are present, the wall is still solved as a cantilever,
            ' with ShearI at node 0 reset to GetDouble(8) first.
            If Not solveSupported Then
                solver.RES.ShearI(0, stage) = BinaryResources.GetDouble(8)
                Cantilever_Conventional(stage, solver, stg, section.Walls(0).Stages(stage), options, boring, driveSide, resistSide, info.UnitSystem, wallIndex, soilLayers, codeSet, section, False, BinaryResources.GetDouble(9), message, txtStatus, errorFlag, indent, True, report, mainForm, False, retWall, logFile, project)
                If retWall.UseRT_Wall Then
                    For idx = Math.Min(solver.StageCount + 1, solver.NodeCount()) To solver.NodeCount()
                        solver.RES.Moment(idx, stage) = solver.RES.Moment(solver.StageCount, stage)
                        solver.RES.ShearI(idx, stage) = solver.RES.ShearI(solver.StageCount, stage)
                        solver.RES.ShearJ(idx, stage) = solver.RES.ShearI(solver.StageCount, stage)
                    Next
                End If
            Else
                ' supportCount counts active supports on this wall, leaving out piles and tiedowns
                ' for retaining walls. It is assigned only on this path, so after a cantilever
                ' solution it keeps its initial 0 and the toe FS step below is skipped.
                supportCount = 0
                For idx = 0 To supports.Count - 1
                    If supports(idx).IsActive(stage) AndAlso (supports(idx).WallIndex = wallIndex Or supports(idx).WallIndexEnd = wallIndex) Then
                        If retWall.UseRT_Wall Then
                            If WallStressCalculator.SupportIsPile(stage, section.Walls(wallIndex).TieRods, wallIndex, supports(idx), False) Then
                                Continue For
                            End If
                            If WallStressCalculator.SupportIsTiedown(stage, section.Walls(wallIndex).TieRods, wallIndex, supports(idx), False) Then
                                Continue For
                            End If
                        End If
                        supportCount = supportCount + 1
                    End If
                Next

                ' With exactly one support, an ordinary wall is solved by Anch_Conventional using
                ' the first active support attached to this wall. A retaining wall uses the fixed
                ' FEM retaining-wall solution.
                If supportCount = 1 Then
                    If Not retWall.UseRT_Wall Then
                        For idx = 0 To supports.Count - 1
                            If supports(idx).IsActive(stage) AndAlso (supports(idx).WallIndex = wallIndex Or supports(idx).WallIndexEnd = wallIndex) Then
                                auxIndex = idx
                                Exit For
                            End If
                        Next
                        Anch_Conventional(stage, solver, supports(auxIndex), stg, options, boring, driveSide, resistSide, info.UnitSystem, wallIndex, section, codeSet, 0, False, BinaryResources.GetDouble(9), message, indent, True, report, effectFS, retWall, project)
                    ElseIf retWall.UseRT_Wall Then
                        FEM_Solution_Fixed_RT_wall(stage, solver, stg, supports, options, boring, driveSide, resistSide, solver.StageCount, info.UnitSystem, wallIndex, section, codeSet, 0, False, BinaryResources.GetDouble(9), message, indent, True, report, effectFS, retWall, project)
                    End If
                End If

                If supportCount > 1 Then
                    If Not retWall.UseRT_Wall Then
                        message = ""
                        ' MultiSupportMethod selects the FEM variant: 0 fixed, 1 simple span, 2
                        ' simple span to zero net shear, 3 manual CT shoring, 4 WMATA. Any other
                        ' value solves nothing and leaves fsText as it was.
                        Select Case stg.MultiSupportMethod
                            Case 0
                                fsText = TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 58263) & stage & TextDecoder.Decode("", 59393)
                                FEM_Solution_Fixed(project, stage, solver, stg, supports, options, boring, driveSide, resistSide, info.UnitSystem, wallIndex, section, codeSet, 0, False, BinaryResources.GetDouble(9), message, indent, True, report, effectFS, soilLayers, retWall, False)
                            Case 2
                                fsText = TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 58263) & stage & TextDecoder.Decode("", 59733)
                                FEM_Solution_Fixed_SimpleSpanToZeroNetShear(stage, solver, stg, supports, options, boring, driveSide, resistSide, info.UnitSystem, wallIndex, section, codeSet, 0, False, BinaryResources.GetDouble(9), message, indent, True, report, stg.SpanSettings, effectFS, soilLayers, retWall, project)
                            Case 1
                                fsText = TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 58263) & stage & TextDecoder.Decode("", 58344)
                                FEM_Solution_Fixed_SimpleSpan(stage, solver, stg, supports, options, boring, driveSide, resistSide, info.UnitSystem, wallIndex, section, codeSet, 0, False, BinaryResources.GetDouble(9), message, indent, True, report, effectFS, soilLayers, retWall, project)
                            Case 3
                                fsText = TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 58263) & stage & TextDecoder.Decode("", 61276)
                                FEM_Solution_Fixed_SimpleSpanCT_ShoringManual(stage, solver, stg, supports, options, boring, driveSide, resistSide, info.UnitSystem, wallIndex, section, codeSet, 0, False, BinaryResources.GetDouble(9), message, indent, True, report, stg.SpanSettings, effectFS, soilLayers, retWall, project)
                            Case 4
                                fsText = TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 58263) & stage & TextDecoder.Decode("", 58684)
                                FEM_Solution_WMATA(stage, solver, stg, supports, options, boring, driveSide, resistSide, info.UnitSystem, wallIndex, section, codeSet, 0, False, BinaryResources.GetDouble(9), message, indent, True, report, effectFS, soilLayers, retWall, project)
                        End Select

                        ' The optional force redistribution runs after the FEM solution, and its
                        ' exceptions are swallowed. The message it collects is logged before
                        ' fsText and the solver message.
                        If stg.Multi_DistributeF Then
                            Try
                                message = ""
                                Multi_DistributeF(stage, stg, supports, solver, options, driveSide, section.LineLoads, wallIndex, section, boring, codeSet, 0, False, BinaryResources.GetDouble(9), message, indent, True, report, effectFS, soilLayers, retWall, project)
                                If logFile IsNot Nothing Then
                                    logFile.WriteMSG(message)
                                End If
                            Catch ex As Exception
                            End Try
                        End If

                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(fsText)
                        End If
                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(message)
                        End If
                        message = ""
                        If stg.ShowFemNote Then
                            fsText = TextDecoder.Decode("", 60476) & indent & TextDecoder.Decode("", 60312)
                        End If
                    ElseIf retWall.UseRT_Wall Then
                        FEM_Solution_Fixed_RT_wall(stage, solver, stg, supports, options, boring, driveSide, resistSide, solver.StageCount, info.UnitSystem, wallIndex, section, codeSet, 0, False, BinaryResources.GetDouble(9), message, indent, True, report, effectFS, retWall, project)
                    End If
                End If
            End If
        End If

        ' MSE simplified reactions are placed after every solution path, whether the wall was
        ' solved as a cantilever or as a supported wall.
        MseCalculator.MSE_PlaceSimplMethodReactions(stage, section, stg, wallIndex)

        ' Mode 0 clears the sliding result and sets MaxIterationFactor to GetDouble(3). Mode 1
        ' stores the computed factor and sets SlidingFlag only when that factor is larger. A
        ' smaller result leaves the flag as it was before the call.
        Select Case stg.SlidingCheckMode
            Case 0
                stg.SlidingFlag = False
                stg.MaxIterationFactor = BinaryResources.GetDouble(3)
            Case 1
                stg.MaxIterationFactor = MseCalculator.MSE_SlidingCheck(stage, section, section.ProjectInfo, stg, wallIndex, driveSide, project, soilLayers, codeSet, options, solver, codeCase, False, BinaryResources.GetDouble(9), report)
                If stg.MaxIterationFactor > BinaryResources.GetDouble(3) Then
                    stg.SlidingFlag = True
                End If
        End Select

        ' Bearing follows the same pattern as sliding. BearingPressure is filled ByRef by the
        ' check, and BearingFlag is set only when BearingFS exceeds GetDouble(3).
        Select Case stg.BearingCheckMode
            Case 0
                stg.BearingFlag = False
                stg.BearingFS = BinaryResources.GetDouble(3)
                stg.BearingPressure = BinaryResources.GetDouble(3)
            Case 1
                stg.BearingFS = MseCalculator.MSE_BearingCapacityCheck(stage, section, section.ProjectInfo, stg, wallIndex, driveSide, project, soilLayers, codeSet, options, solver, codeCase, False, BinaryResources.GetDouble(9), report, stg.BearingPressure)
                If stg.BearingFS > BinaryResources.GetDouble(3) Then
                    stg.BearingFlag = True
                End If
        End Select

        ' For the MSE drive method, each support of type GetInt(20), GetInt(21) or 8 takes as its
        ' stage axial force the larger of the child maximum and the existing axial force. For
        ' example, 40 and 35 give 40, written to both AxialForces and FxST. supportNo counts every
        ' support in the list, including skipped ones.
        If stg.DriveMethod = BinaryResources.GetInt(28) Then
            Dim supportNo As Integer = -1
            For Each sup As SoilReinforcement.Support In section.Supports2
                supportNo = supportNo + 1
                If sup.Type = BinaryResources.GetInt(20) Or sup.Type = BinaryResources.GetInt(21) Or sup.Type = 8 Then
                    report.Add_SimpleText(TextDecoder.Decode("", 60306) & Math.Round(sup.Elevation, 3))
                    Dim maxForce As Double = Math.Max(sup.ChildSupports(stage).MaxForce, sup.AxialForces(stage))
                    report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 61283), TextDecoder.Decode("", 63157) & supportNo, TextDecoder.Decode("", 61283), TextDecoder.Decode("", 60040), TextDecoder.Decode("", 60766), TextDecoder.Decode("", 58871), CStr(Math.Round(maxForce, info.Style)), info.Material)
                    report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 61283), TextDecoder.Decode("", 63157) & supportNo, CStr(Math.Round(sup.ChildSupports(stage).MaxForce, info.Style)), "", CStr(Math.Round(sup.AxialForces(stage), info.Style)), "", CStr(Math.Round(maxForce, info.Style)), info.Material)
                    sup.AxialForces(stage) = maxForce
                    sup.FxST(stage) = maxForce
                End If
            Next
        End If

        ' Only wall moments and shears are scaled by effectFS, and only after the solution.
        ' Support forces and the checks above remain unscaled.
        If effectFS <> BinaryResources.GetDouble(9) Then
            Multiply_WallM(solver, stage, effectFS)
            Multiply_WallV(solver, stage, effectFS)
        End If

        If supportCount >= 1 Then
            stg.CodeSettings = SetMinToeFSrequirements(codeSet.Cases(0), False)
        End If

        If Not retWall.UseRT_Wall Then
            If stg.Use_FS_Embed Then
                ' The embedment ratio is recomputed only when EmbedmentFS is not already at least
                ' GetDouble(9) (a NaN also passes) and a required embedment is set. depth = EL(bb)
                ' - WallBottomActive; for example, 90 - 80 = 10 with a required 8 gives a ratio of
                ' 1.25, and the FS becomes the smaller of 1.25 and its old value.
                If (Not (stg.EmbedmentFS >= BinaryResources.GetDouble(9))) = True And stg.RequiredEmbedment > BinaryResources.GetDouble(8) Then
                    Try
                        embedDepth = solver.RES.EL(solver.RES.bb(stage)) - stg.WallBottomActive
                        stg.EmbedmentRatio = embedDepth / stg.RequiredEmbedment
                        stg.EmbedmentFS = Math.Min(stg.EmbedmentRatio, stg.EmbedmentFS)
                        report.Add_SimpleText(TextDecoder.Decode("", 58493))
                        report.Add_SimpleEqual(TextDecoder.Decode("", 57643), TextDecoder.Decode("", 62961), CStr(Math.Round(embedDepth, 3)), section.ProjectInfo.Panel & TextDecoder.Decode("", 61602))
                        report.Add_SimpleEqual(TextDecoder.Decode("", 57643), TextDecoder.Decode("", 61951), CStr(Math.Round(stg.RequiredEmbedment, 3)), section.ProjectInfo.Panel & TextDecoder.Decode("", 61227))
                        report.Add_TwoParameterFraction(TextDecoder.Decode("", 63601), TextDecoder.Decode("", 61073), TextDecoder.Decode("", 57643), TextDecoder.Decode("", 62961), TextDecoder.Decode("", 57643), TextDecoder.Decode("", 61951), CStr(Math.Round(stg.EmbedmentRatio, 3)), TextDecoder.Decode("", 57647))
                    Catch ex As Exception
                    End Try
                Else
                    stg.EmbedmentRatio = stg.EmbedmentFS
                End If
            End If
            report.Add_SimpleEqual(TextDecoder.Decode("", 63601), TextDecoder.Decode("", 61513), CStr(Math.Round(stg.EmbedmentFS, 3)), TextDecoder.Decode("", 60459))
        End If

        ' Nodes above WallTopActive get their displacement set to GetDouble(8). The scan stops at
        ' the first node at or below the top, so it relies on elevations decreasing with node
        ' index, and it is skipped entirely when node 0 is already at or below the top.
        If solver.RES.EL(0) > stg.WallTopActive Then
            For idx = 0 To solver.NodeCount()
                If solver.RES.EL(idx) > stg.WallTopActive Then
                    solver.DisplacementDx(idx, stage) = BinaryResources.GetDouble(8)
                End If
                If solver.RES.EL(idx) <= stg.WallTopActive Then
                    Exit For
                End If
            Next
        End If

        ' Cumulative displacements add the previous stage's value node by node. This runs after
        ' the zeroing above, so nodes above the wall top end up holding the previous stage's
        ' value.
        If stage > 0 And stg.Mutli_PreviousDx Then
            For idx = 0 To solver.NodeCount()
                solver.DisplacementDx(idx, stage) = solver.DisplacementDx(idx, stage) + solver.DisplacementDx(idx, stage - 1)
            Next
        End If

        ' The axial wall load and the thermal strut loads are set before the support design
        ' update, so that the design sees them. Exceptions during the design update are swallowed,
        ' and its message is logged only when it is not empty.
        WallDesign.Calc_AxialWallLoad(stage, section, wallIndex, axialLoads, stg.UseWallAxial, project.Walls, project.Steel, project.Concrete, project.RebarSteel, project)
        Call New SoilReinforcement.StrutChecker().PassThermalLoadsToSupports(supports, stage, project)

        Try
            supportMessage = ""
            SoilReinforcement.Update_SupportDesign(stage, supports, retWall, boring, info.UnitSystem, soilLayers, codeSet, section, loadCase, errorFlag, False, supportMessage, indent, project)
            If supportMessage <> "" Then
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(TextDecoder.Decode("", 57647))
                End If
                If logFile IsNot Nothing Then
                    logFile.WriteMSG(supportMessage & TextDecoder.Decode("", 60476))
                End If
                supportMessage = ""
            End If
        Catch ex As Exception
        End Try

        ' Retaining-wall stresses are computed last, from the final solver results and the
        ' concrete code chosen by section.ConcCodeIndex.
        If retWall.UseRT_Wall Then
            WallStressCalculator.Calculate_RT_WallStress(section.Walls(wallIndex).TieRods, retWall, stage, stg, driveSide, boring, options, info.UnitSystem, soilLayers, section, wallIndex, codeSet, codeCase, False, BinaryResources.GetDouble(9), SlabDesign.MaterialCodes(section.ConcCodeIndex), errorFlag, loadCase, otherWall, solver, logFile, project)
        End If

    End Sub

End Module
