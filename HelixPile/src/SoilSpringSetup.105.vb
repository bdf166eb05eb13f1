Partial Friend Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Hands the project's concrete materials to the program-wide list (ModMain.Concrete) that
        ''' the section and code checks read by material index.
        ''' </summary>
        Private Shared Sub PassAllConcreteMaterialParameters(ByRef Concrete() As MaterialRoutines.Material, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2)
            ModMain.Concrete = MaterialRoutines.CopyMaterialArray(Concrete)
        End Sub

        ''' <summary>
        ''' Runs the full analysis of one design section. It prepares the section and its linked
        ''' data, and stops early with a message if a blocking module is found. An outer While loop
        ''' runs once per active load code, and an inner While loop repeats the stage analysis for
        ''' statistical iterations or after a toe-embedment change. Composite envelopes and results
        ''' are copied to the walls after the last code, and the post-analysis steps after Jump1k
        ''' run whenever the version check passes.
        ''' </summary>
        Public Shared Sub CalculateALLnew(ByRef project As CountryLookup.ProjectModel, ByRef logFile As FileUtilities.LogFile, ByRef section As SummaryTableBuilder.DesignSection, ByRef statusBox As System.Windows.Forms.TextBox, ByRef detailsBox As System.Windows.Forms.TextBox, ByRef sectionIndex As Integer, ByRef progressBar As System.Windows.Forms.ProgressBar, ByRef progressOffset As Integer, ByRef mainForm As HelixPile.FormMainNew, ByVal calculatePileEnvelopes As Boolean, Optional ByVal showMessages As Boolean = True, Optional ByVal reserved As Boolean = False)

            Dim waterMessage, zeroStageMessage, statusText As String
            Dim toeWallIndex As Integer

            Dim wall1EnvA(,), wall2EnvA(,), wall1EnvE(,), wall2EnvE(,), wall1EnvB(,), wall2EnvB(,), wall1EnvC(,), wall2EnvC(,) As Double
            Dim wall1EnvD(), wall2EnvD() As Double
            Dim supportEnvA(,), supportEnvB(,), supportEnvC(,), supportEnvD(,), supportEnvE(,), supportEnvF(,) As Double
            Dim wall1StageFsB(), wall1StageFsA(), wall1StageFsD(), wall1StageFsC() As Double
            Dim wall2StageFsB(), wall2StageFsA(), wall2StageFsD(), wall2StageFsC() As Double
            Dim savedNodeCounts() As Integer

            Dim supportNote, deadmanNote As String
            Dim progressTotal As Integer
            Dim copyResults, fmFound, abtFound, grvFound, quayFound, extrFound, mserFound As Boolean

            ' boringCopy is filled from the section's boring further down, before anything else
            ' changes the section. It is the boring later passed to the support capacities, the
            ' water flow net, the slope analysis and the tip resistances, while other steps read
            ' project.Borings(section.BoringIndex) directly.
            Dim boringCopy As New BoringHelpers.Boring(GetInt(1) <> 0, GetInt(1) <> 0)
            Dim sourceBoring As BoringHelpers.Boring = project.Borings(section.BoringIndex)

            Dim fmMessage, abtMessage, grvMessage, extrMessage, mserMessage As String
            Dim idx, counter, codeCount, supportUpper, optimizationCount As Integer
            Dim redesignSettings As RedesignHelpers.RedesignSettings
            Dim stageMode, iteration As Integer
            Dim firstPass As Boolean
            Dim savedWallNodes As List(Of Integer)
            Dim stageCount As Integer
            Dim warningsChecked As Boolean
            Dim codeIndex As Integer
            Dim soilCode As SoilCodeDefaults.SoilCodeSet
            Dim suppress As Boolean
            Dim sectionInfo As ProjectInfoHelper.ProjectInfo2
            Dim soilLayers As List(Of EarthPressure.SoilLayer2)
            Dim statIterations, codeRunIndex As Integer
            Dim activeCodes As List(Of Integer)
            Dim runCompositeEnvelopes As Boolean
            Dim tipIndexes() As Integer
            Dim elementLength As Double
            Dim wallOrder As List(Of Integer)
            Dim updateChecks, useFeResults, appendRevision, useBonds, useFeCapacities As Boolean

            Dim copyLayers As Boolean = GetInt(1) <> 0
            Dim copyExtras As Boolean = GetInt(1) <> 0

            ' The two flags decide whether layers and extra data go into boringCopy; both come
            ' from GetInt(1) <> 0.
            sourceBoring.CopyTo(boringCopy, copyLayers, copyExtras)

            UnitConversions.ShowSearchBar = GetInt(1) <> 0

            ' Coordinates are rounded first, so the linking, consistency checks and elevation
            ' setup that follow all work from the rounded geometry.
            section.RoundCoordinates(GetInt(2), project)
            WallDesign.Wall.PerformGFRPconsistencyChecks(project.Walls)

            Try

                ' A section linked to a different design section takes that section's data through
                ' Copy_DesignSection, called on the linked section with this one as the target.
                ' Any exception here is caught, and the run carries on with the section as it
                ' stands.
                If section.LinkToDesignSection Then

                    If section.LinkIndex <> sectionIndex Then

                        If logFile IsNot Nothing Then
                            logFile.WriteMSG(Decode("", 63190) & sectionIndex & Decode("", 58265) & section.LinkIndex & Decode("", 60027))
                        End If

                        ' copyResults starts from GetInt(0) <> 0 and is switched to GetInt(1) <> 0
                        ' only when this section already holds results. Copy_DesignSection
                        ' therefore gets both section.HasResults and copyResults, and uses them to
                        ' decide how results are handled during the copy.
                        copyResults = GetInt(0) <> 0

                        If section.HasResults Then
                            copyResults = GetInt(1) <> 0
                        End If

                        project.DesignSections(section.LinkIndex).Copy_DesignSection(section, GetInt(0) <> 0, GetInt(0) <> 0, GetInt(0) <> 0, GetInt(0) <> 0, GetInt(0) <> 0, GetInt(0) <> 0, GetInt(1) <> 0, GetInt(1) <> 0, GetInt(1) <> 0, GetInt(1) <> 0, section.HasResults, copyResults, GetInt(0) <> 0, project)

                        section.ExamineWallBottomAndModelDimensions(project)

                    End If

                Else
                    section.ExamineWallBottomAndModelDimensions(project)
                End If

            Catch ex As Exception

            End Try

            ' ViewItems and Details are replaced by new lists, so stage records from an earlier
            ' run of this section do not mix with the records this run adds.
            section.ViewItems = New List(Of UnsatAnalysisModule.StageRecord)

            section.PassWaterUseCustomConsistencyChecks()

            section.SetWaterElevationsForFloods()
            section.Details = New List(Of SectionModels.StageData)

            ' Global wall coordinates are set before ApplyOnlyLEM and the result resets. Every
            ' later elevation and load-index step reads them.
            section.SetGlobalXYcoordinatesForAllWalls(project)

            section.ApplyOnlyLEM()
            section.PassWallInstanceToResultsAllWalls(project)
            section.ResetOtherResults()
            section.SupportElementConsistencyCheck()
            section.ResetMSEFS()

            ' Envelopes for non-helical piles are worked out only when the caller asks for them.
            ' This happens before any stage is analysed.
            If calculatePileEnvelopes Then
                CalculateNonHelicalPileEnvelopes(section, project)
            End If

            CalculationModule.DefaultHandler.Apply_AASHTO17_GSBTW2_WallFriction(section, GetInt(0) <> 0)

            ' The six module checks are evaluated here but only acted on after the common setup
            ' steps below. Each found module then ends the method with a message box.
            fmFound = Defaults.CheckFM(section)
            abtFound = Defaults.CheckABT(section)
            grvFound = Defaults.CheckGRV(section)
            quayFound = Defaults.CheckQuayModule(section)
            extrFound = Defaults.CheckEXTR(section, project)
            mserFound = Defaults.CheckMSER(section)

            ' When ExamineSameSurfaceZeroStage returns True, the message it filled is extended
            ' with the section name. It is shown only when IsEnabled is False, and the whole
            ' analysis is skipped; only the StageIndexes removal at the end still runs.
            If section.ExamineSameSurfaceZeroStage(zeroStageMessage) Then

                zeroStageMessage = zeroStageMessage & SelectConfigTextByIndex(GetInt(914)) & section.Name & SelectConfigTextByIndex(GetInt(915))

                If Not IsEnabled Then

                    MsgBox(zeroStageMessage, GetInt(1), SelectConfigTextByIndex(GetInt(916)))

                End If

            Else

                fmMessage = Decode("", 61752)
                abtMessage = Decode("", 63530)
                grvMessage = Decode("", 57405)
                extrMessage = Decode("", 63537)
                mserMessage = Decode("", 58398)

                ' The setup steps from here to FixMatchingPoints run in this order once per call,
                ' before any stage is analysed. SetStageWallActivations is called again later, but
                ' only after a toe optimization has changed the embedment.
                PAR_EnableLEMiRequired(section)

                ' ModMain.Concrete is set before PassToDS_WallSec_Mat hands the material arrays to
                ' the wall sections further down.
                PassAllConcreteMaterialParameters(project.Concrete, project.GeneralInfo)

                section.SetStageWallActivations()

                EraseIntermediateSlopeSurfaces(section)

                Pass_LininingBooleansOnModeL(section)

                ' waterMessage is filled here and passed on to the element integrity check, the
                ' support checks and the support capacities. It is cleared after the capacities
                ' are done.
                section.ExamineCustomSurfaceWaterSettings(waterMessage)

                BeamDrawing.WallElementsIntegrityCheck(section, waterMessage, project)

                section.ExamineCodeCompatibility()

                section.PassDeadmanImpactFactorsToBothWalls()

                ResetXMLcalcsForDS(section)

                WallAnalysis2.ActivePassiveAutoSearchResetCalc(section)

                section.PassRTwallTypeFromSections(project)

                section.SetWaleSupportSpacingToOne()

                section.SetSoilZoneSettings()
                section.SetStoneColumnSettings()
                SoilModel.SoilZone.FixMatchingPoints(section.SoilZones)

                ' With a toe berm the wall model is switched off by SetNoWallModel. Each wall then
                ' gets a fixed length from GetDouble(17) and a fixed node count from GetInt(15),
                ' and the element-length logic further down starts from these.
                If section.HasToeBerm Then

                    CalculationModule.CommandHandler.SetNoWallModel(section, GetInt(0) <> 0, project)

                    For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()
                        section.Walls(wallNo).MyWall.L = GetDouble(17)
                        section.Walls(wallNo).MyWall.Nd = GetInt(15)
                    Next

                End If

                ' Support result arrays are sized once here for the current stage count. Each
                ' analysis pass sizes them again with the opposite flag value.
                SoilReinforcement.REDIM_Support_Results(section.GetNumberOfStages(), section.Supports2, GetInt(1) <> 0, project.Slabs, project.GeneralInfo)
                UnitConversions.CheckAnalysisStabilityWarning502()

                ' For a spring analysis whose SolverStep equals GetInt(0), UseConventional is set
                ' from GetInt(0) <> 0. Every later branch that tests UseConventional follows this
                ' value.
                If section.UseSprings Then

                    If section.SolverStep = GetInt(0) Then
                        section.UseConventional = GetInt(0) <> 0
                    End If

                End If

                deadmanNote = Decode("", 62442)
                supportNote = Decode("", 57912)
                section.MaxDemand = GetDouble(8)

                ' Only the first found module in the order FM, ABT, GRV, quay, EXTR, MSER is
                ' reported. Exit Sub leaves before StageIndexes.Remove at the end, so sectionIndex
                ' stays in StageIndexes on these paths.
                If fmFound Then
                    MsgBox(fmMessage, GetInt(1), UnitConversions.AppTitle & Decode("", 62088))
                    Exit Sub
                ElseIf abtFound Then
                    MsgBox(abtMessage, GetInt(1), UnitConversions.AppTitle & Decode("", 58942))
                    Exit Sub
                ElseIf grvFound Then
                    MsgBox(grvMessage, GetInt(1), UnitConversions.AppTitle & Decode("", 57509))
                    Exit Sub
                ElseIf quayFound Then
                    MsgBox(grvMessage, GetInt(1), UnitConversions.AppTitle & Decode("", 59393))
                    Exit Sub
                ElseIf extrFound Then
                    MsgBox(extrMessage, GetInt(1), UnitConversions.AppTitle & Decode("", 63663))
                    Exit Sub
                ElseIf mserFound Then
                    MsgBox(mserMessage, GetInt(1), UnitConversions.AppTitle & Decode("", 61254))
                    Exit Sub
                End If

                ' The loop state is initialised here. iteration and firstPass drive the
                ' statistical passes, optimizationCount limits toe re-runs, savedWallNodes keeps
                ' each wall's node count, and warningsChecked makes the pre-warning tests run
                ' once.
                counter = section.GetNumberOfStages()
                optimizationCount = GetInt(0)
                redesignSettings = section.AnalysisSettings
                iteration = GetInt(1)
                firstPass = GetInt(1) <> 0
                savedWallNodes = New List(Of Integer)
                stageCount = section.GetNumberOfStages()
                warningsChecked = (GetInt(1) And 255) <> 0
                codeIndex = GetInt(1)

                ' soilCode starts from a reset code set. When several codes are active, its Cases
                ' and Factors are replaced from SoilCodeDefaults.ColumnList for the code being
                ' run.
                soilCode = New SoilCodeDefaults.SoilCodeSet
                SoilCodeDefaults.Reset_SoilCode(soilCode)

                BeamDrawing.WallElementClassicalWarning(section)

                ' Zero-stage code settings are spread to all stages first. Later code looks at
                ' UseMultipleCodes and MultCode only on the first wall's first stage and relies on
                ' the other stages matching it.
                PassZeroStageMultipleCodeSettingsToAllStages(section)

                section.PassToDS_WallSec_Mat(project.Steel, project.RebarSteel, project.Concrete, project)

                ' suppress follows WallDesign.SuppressMessages and is handed to
                ' CheckAxisymWallProp so that the check can stay silent.
                suppress = GetInt(0) <> 0
                If WallDesign.SuppressMessages Then
                    suppress = GetInt(1) <> 0
                End If

                ' The analysis goes on only if CheckAxisymWallProp returns False or the section
                ' uses limit states. Otherwise the method falls through to the StageIndexes
                ' removal.
                If Not section.CheckAxisymWallProp(suppress, project) OrElse section.UseLimitState Then

                    ' Each Boolean is turned into 1 or 0 and compared with GetInt(1), and both
                    ' comparisons must hold. For example, LoadCase below GetInt(1) together with a
                    ' linked section gives 1 And 1, and the tieback supports are auto-sized.
                    If If(section.LoadCase < GetInt(1), 1, 0) = GetInt(1) And If(section.LinkToDesignSection, 1, 0) = GetInt(1) Then
                        section.AutoSizeTiebackSupports(project.Sleeves, project.Borings(section.BoringIndex), section.LoadCase, section.UseCustomLineMode, project)
                    End If

                    section.PassUserCodeSelectionsToAllStages()

                    If section.UseRightWall And section.GetNumberOfWalls() > GetInt(1) Then

                        Dim wallCount As Integer = section.GetNumberOfWalls()

                        ' ReDim without Preserve replaces SectionFlags and Walls2 with fresh
                        ' arrays. Values from a previous run are dropped before DET_ReqWall fills
                        ' SectionFlags per wall later.
                        ReDim section.SectionFlags(wallCount), section.Walls2(wallCount)
                        section.SectionFlags(wallCount) = GetInt(1) <> 0
                        section.SectionFlags(wallCount) = GetInt(1) <> 0
                    Else
                        ReDim section.SectionFlags(0), section.Walls2(0)
                        section.SectionFlags(GetInt(1)) = GetInt(1) <> 0
                    End If

                    If section.UseSprings Then
                        PARATIE_CLAY_FcvFpeakLimit(project.Borings(section.BoringIndex), project.Sleeves)
                    End If

                    ' ExamineVersionLimitations returns a count, and the analysis runs only when
                    ' it is at most GetInt(1). codeCount is then reused to count the active load
                    ' codes.
                    codeCount = WallAnalysis2.ExamineVersionLimitations(section, detailsBox, project)

                    If codeCount <= GetInt(1) Then

                        sectionInfo = section.ProjectInfo

                        ' soilLayers gets one SoilLayer2 for each entry of project.Sleeves and is
                        ' filled from it. It is the working soil list passed to every stage,
                        ' spring and capacity step. It is refilled from the sleeves on the first
                        ' statistical pass and before each further code.
                        soilLayers = New List(Of EarthPressure.SoilLayer2)
                        For idx = GetInt(1) To project.Sleeves.Count - GetInt(0)
                            soilLayers.Add(New EarthPressure.SoilLayer2(GetInt(1) <> 0))
                            project.Sleeves(idx).CopyTo(soilLayers(idx), GetInt(1) <> 0, GetInt(1) <> 0)
                        Next

                        SoilNails_SetElementsAll(section)
                        SoilNailsFacing_ResetResults(section)
                        SoilNailFacings_CalculateCapacities(section, sectionIndex, project)

                        ' Stage statistics are set up per wall before any pass runs. Each wall's
                        ' starting node count is kept in savedWallNodes, because the spring setup
                        ' and the envelope trimming overwrite MyWall.Nd later and it is restored
                        ' from this list.
                        statIterations = section.STAT_nITER - GetInt(0)

                        For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()
                            SetUP_AllStageStatistics(section.Walls(wallNo).Stages, statIterations,
                                                     section.Supports2, section.STAT_Use)

                            savedWallNodes.Add(section.Walls(wallNo).MyWall.Nd)
                        Next

                        ' codeRunIndex starts at -1 and is advanced when a code is loaded and
                        ' after each code run. The loop exits, and the results are copied, when it
                        ' reaches activeCodes.Count - GetInt(0).
                        codeRunIndex = -1

                        activeCodes = New List(Of Integer)
                        runCompositeEnvelopes = GetInt(1) <> 0

                        ' An entry of -1 in tipIndexes marks a stage with no tip index yet. The
                        ' array is sized to the stage count and reset in the same way at the start
                        ' of every pass.
                        ReDim tipIndexes(section.GetNumberOfStages())
                        For idx = GetInt(1) To tipIndexes.GetUpperBound(GetInt(1))
                            tipIndexes(idx) = -1
                        Next

                        codeCount = GetInt(1)

                        ' Multiple-code settings are read only from the first wall's first stage.
                        ' activeCodes collects the CodeIndex of each enabled MultCode entry in
                        ' list order, and codeCount grows by GetInt(0) for each.
                        If section.Walls(GetInt(1)).Stages(GetInt(1)).UseMultipleCodes Then

                            For idx = GetInt(1) To section.Walls(GetInt(1)).Stages(GetInt(1)).MultCode.Count - GetInt(0)
                                If section.Walls(GetInt(1)).Stages(GetInt(1)).MultCode(idx).Enabled Then
                                    codeCount += GetInt(0)
                                    activeCodes.Add(section.Walls(GetInt(1)).Stages(GetInt(1)).MultCode(idx).CodeIndex)
                                End If
                            Next

                            For idx = SoilCodeDefaults.ColumnList.Count - GetInt(0) To GetInt(1) Step -1
                                section.Walls(GetInt(1)).Stages(GetInt(1)).Mult_Codes(idx)
                            Next

                            ' runCompositeEnvelopes starts from GetInt(1) <> 0 and is set from
                            ' GetInt(0) <> 0 when codeCount exceeds GetInt(0). Together with
                            ' UseMultipleCodes it decides whether the composite envelope step runs
                            ' after a code.
                            If codeCount > GetInt(0) Then
                                runCompositeEnvelopes = GetInt(0) <> 0
                            End If

                            ' The six support envelope arrays are sized as supports by stages
                            ' once, before the code loop. They are then kept across every code run
                            ' by Calculate_RsupportMaxMin and read at the end by
                            ' Copy_EnvelopesToSupportReactions.
                            Try

                                supportUpper = section.Supports2.Count - GetInt(0)
                                ReDim Preserve supportEnvA(supportUpper, section.GetNumberOfStages())
                                ReDim Preserve supportEnvB(supportUpper, section.GetNumberOfStages())
                                ReDim Preserve supportEnvC(supportUpper, section.GetNumberOfStages())
                                ReDim Preserve supportEnvD(supportUpper, section.GetNumberOfStages())
                                ReDim Preserve supportEnvE(supportUpper, section.GetNumberOfStages())
                                ReDim Preserve supportEnvF(supportUpper, section.GetNumberOfStages())

                            Catch ex As Exception

                            End Try

                        End If

                        ' The outer loop runs once per load code. With multiple codes, it loads
                        ' the first code in activeCodes for which Mult_Codes(code) returns True.
                        ' Without multiple codes it enters the analysis directly at Jump1941.
                        While True

                            If section.Walls(GetInt(1)).Stages(GetInt(1)).UseMultipleCodes Then

                                For Each code As Integer In activeCodes

                                    If section.Walls(GetInt(1)).Stages(GetInt(1)).Mult_Codes(code) Then
                                        ' Cases(GetInt(1)) and Factors are cloned from the code's
                                        ' column entry, so that later changes to soilCode do not
                                        ' alter SoilCodeDefaults.ColumnList.
                                        soilCode.Cases(GetInt(1)) = SoilCodeDefaults.ColumnList(code).Cases(GetInt(1)).Clone()

                                        soilCode.Factors = SoilCodeDefaults.AdditionalLoad.CloneList(SoilCodeDefaults.ColumnList(code).Factors)
                                        codeRunIndex += GetInt(0)
                                        codeIndex = code
                                        If logFile IsNot Nothing Then
                                            logFile.WriteMSG(Decode("", 60759) & CStr(codeIndex) & Decode("", 59428) & soilCode.Name)
                                        End If

                                        GoTo Jump1941
                                    End If
                                Next

                                ' If no active code passes Mult_Codes, the analysis and envelope
                                ' steps are skipped and control goes straight to the post-analysis
                                ' block at Jump1k.
                                GoTo Jump1k

                            End If

Jump1941:
                            ' The inner loop is one full analysis pass. It repeats for statistical
                            ' iterations and restarts through Continue While after a toe-embedment
                            ' optimization attempt.
                            While True

                                ReDim tipIndexes(section.GetNumberOfStages())
                                For idx = GetInt(1) To tipIndexes.GetUpperBound(GetInt(1))
                                    tipIndexes(idx) = -1
                                Next

                                Try

                                    ' Every support's IsPile is set from GetInt(1) <> 0 at the
                                    ' start of each pass, before any stage uses the supports.
                                    For idx = GetInt(1) To section.Supports2.Count - GetInt(0)
                                        section.Supports2(idx).IsPile = GetInt(1) <> 0
                                    Next

                                Catch ex As Exception

                                End Try

                                ' On first-pass iterations of a statistical run,
                                ' SOIL_AllSoilsStatistical works on the sleeves and soilLayers.
                                ' soilLayers is then refilled from project.Sleeves whenever
                                ' firstPass holds.
                                If section.STAT_Use And If(firstPass, 1, 0) = GetInt(1) Then
                                    EarthPressure.SOIL_AllSoilsStatistical(project.Sleeves, soilLayers, GetInt(1))
                                End If

                                If firstPass Then
                                    For idx = GetInt(1) To project.Sleeves.Count - GetInt(0)
                                        project.Sleeves(idx).CopyTo(soilLayers(idx), GetInt(1) <> 0, GetInt(1) <> 0)
                                    Next
                                End If

                                ' Statistical runs restore each wall's original node count before
                                ' the element size is worked out again. The status text gets the
                                ' iteration number appended and is both shown and logged.
                                If section.STAT_Use Then
                                    For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()
                                        section.Walls(wallNo).MyWall.Nd = savedWallNodes(wallNo)
                                    Next
                                    Try
                                        UnitConversions.ProjectName = Decode("", 62193)
                                        Update_TXTbox(statusBox, UnitConversions.ProjectName)

                                        If logFile IsNot Nothing Then
                                            logFile.WriteMSG(UnitConversions.ProjectName)
                                        End If
                                        UnitConversions.ProjectName &= Decode("", 60698) & CStr(iteration)
                                        Update_TXTbox(statusBox, UnitConversions.ProjectName)

                                        If logFile IsNot Nothing Then
                                            logFile.WriteMSG(UnitConversions.ProjectName)
                                        End If

                                    Catch ex As Exception

                                    End Try

                                End If

                                stageMode = GetInt(1)
                                ' elementLength starts as ReferenceDepth. If wall 1 has at most
                                ' GetInt(1) nodes, it gets GetInt(45) nodes and elementLength
                                ' becomes its length over that count. For example, L = 18 and 45
                                ' nodes give 0.4.
                                elementLength = section.ReferenceDepth

                                If section.Walls(GetInt(1)).MyWall.Nd <= GetInt(1) Then
                                    section.Walls(GetInt(1)).MyWall.Nd = GetInt(45)
                                    elementLength = section.Walls(GetInt(1)).MyWall.L / section.Walls(GetInt(1)).MyWall.Nd
                                End If

                                ' With springs every wall is divided at the same element length.
                                ' For example, a 12 m wall with elementLength 0.4 gives Nd = 30;
                                ' when the division is not whole, assigning it to an Integer Nd
                                ' rounds it.
                                If section.UseSprings Then
                                    'set number of elements
                                    For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()
                                        section.Walls(wallNo).MyWall.Nd = section.Walls(wallNo).MyWall.L / elementLength
                                    Next
                                End If

                                ReDim savedNodeCounts(section.GetNumberOfWalls())

                                ' Node counts are kept here only when both conventional and spring
                                ' analysis are on. They are written back at the end only for walls
                                ' using UseRT_Wall, and only when FE is also on.
                                If section.UseConventional And If(section.UseSprings, 1, 0) = GetInt(1) Then
                                    For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()
                                        savedNodeCounts(wallNo) = section.Walls(wallNo).MyWall.Nd
                                    Next
                                End If

                                ' Wall elements are reset before SetUpWallElevationsNew and
                                ' RedimensionWallParameters size each wall's data for the current
                                ' stage count. SoilStressAr is cleared, so it is built again
                                ' during this pass.
                                If section.UseConventional Then
                                    BeamDrawing.ResetWallElements(section)
                                End If

                                For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()
                                    WallDesign.SetUpWallElevationsNew(section.Supports2, section.Walls(wallNo), project.Borings(section.BoringIndex), section, wallNo, GetInt(0) <> 0, project)

                                    WallDesign.RedimensionWallParameters(section.Walls(wallNo).Settings,
                                                         section.GetNumberOfStages(), section, GetInt(0) <> 0, wallNo, wallNo, section.Walls(wallNo).MyWall, project)

                                    section.Walls(wallNo).Settings.SoilStressAr = Nothing

                                    Try

                                        ' Anchor elevations are set for each wall through the
                                        ' first anchor, which receives the whole section. A
                                        ' failure is caught and leaves that wall's anchors as they
                                        ' are.
                                        If section.Anchors IsNot Nothing Then
                                            section.Anchors(GetInt(1)).SetElevationsAllElements(section, wallNo)
                                        End If

                                    Catch ex As Exception

                                    End Try
                                Next

                                Try
                                    FlowBoundaryHelpers.Set_GroundWaterEL(section.Walls(GetInt(1)).GroundWater, GetInt(0), section.Nstages, section, GetInt(1))
                                Catch ex As Exception
                                End Try

                                If section.UseConventional Then

                                    ' Without FE, the first stage whose water mode equals
                                    ' GetInt(18) triggers one FEM-only groundwater flow run, and
                                    ' the GoTo leaves the stage scan. In either case the LEM water
                                    ' pressures and vertical stresses are computed next.
                                    If Not section.UseFE() Then
                                        For stageNo As Integer = GetInt(1) To section.Walls(GetInt(1)).Stages.Count - GetInt(0)
                                            If section.Walls(GetInt(1)).Stages(stageNo).WaterData.Mode = GetInt(18) Then
                                                section.PerformFEMonlygroundflow(sectionIndex, section, soilLayers, logFile)
                                                GoTo FEM_GroundFLow
                                            End If
                                        Next
                                    End If

FEM_GroundFLow:

                                    CalculateLEM_WaterPressuresAndVerticalStressesAllStages(section.Walls(GetInt(1)).Settings, section, section.Walls(GetInt(1)).Stages, section.Walls(GetInt(1)).GroundWater, project.Borings(section.BoringIndex), soilLayers, soilCode, section.UseCustomLineMode, stageMode, sectionInfo, section.Walls(GetInt(1)).MyWall, logFile, project)

                                End If

                                'CALCULATE SOIL ELEMENTS' SPRING STIFFNESS AND STRENGTHS

                                SetUp_SoilSpringStrengthsDeepEX(project.Borings(section.BoringIndex), section.Walls(GetInt(1)).Settings, section.Walls(GetInt(1)).Stages, section.Walls(GetInt(1)).GroundWater, soilLayers, soilCode, section, GetInt(0) <> 0, GetInt(1), section.UseCustomLineMode, GetInt(0) <> 0, section.Walls(GetInt(1)).MyWall, logFile, project.Borings, project.Sleeves, project.SptRecords, project.CptRecords, project)

                                If section.Walls(GetInt(1)).MyWall.UseRT_Wall Then
                                    For stageNo As Integer = GetInt(1) To section.GetNumberOfStages()
                                        If section.Walls(GetInt(1)).Stages(stageNo).UseRtSoilPressure Then
                                            Place_RT_Wal_SoilP(stageNo, project.Borings(section.BoringIndex), section.Walls(GetInt(1)).Stages(stageNo), section.Walls(GetInt(1)).MyWall, section.Walls(GetInt(1)).TieRods, soilLayers, soilCode, section.ProjectInfo.UnitSystem, section, section.UseCustomLineMode, project)
                                        End If
                                    Next

                                End If

                                Try

                                    ' Exit Try skips the spring change when the section has no
                                    ' soil changes. A positive count still has to satisfy the test
                                    ' below before MODIFY_WALLsprings_Change runs.
                                    If section.SoilChanges.Count = 0 Then Exit Try

                                    If section.SoilChanges.Count - GetInt(0) >= GetInt(1) Then 'MULTIWALL SPRINGS
                                        UnitConversions.ProjectName = Decode("", 62668)
                                        Update_TXTbox(statusBox, UnitConversions.ProjectName)

                                        If logFile IsNot Nothing Then
                                            logFile.WriteMSG(Decode("", 63537) & UnitConversions.ProjectName)
                                        End If

                                        MODIFY_WALLsprings_Change(GetInt(1), section.Walls(GetInt(1)).Settings, section.SoilChanges,
                                                     section.Walls(GetInt(1)).Stages, section.ProjectInfo.UnitSystem, soilLayers, section.ProjectInfo, project.Sleeves)

                                    End If

                                Catch ex As Exception

                                End Try

                                ' Support results are sized again each pass because the stage
                                ' count or supports may have changed since the setup step. Wall
                                ' indexes are then checked against the current number of walls.
                                SoilReinforcement.REDIM_Support_Results(section.GetNumberOfStages(), section.Supports2, GetInt(0) <> 0, project.Slabs, project.GeneralInfo)

                                Check_Support_WallIndexes(section.Supports2, section.GetNumberOfWalls())

                                ' At-rest springs are set up and then reset for wall GetInt(1)
                                ' before any stage is calculated.
                                SetUp_SoilSprings_AtRest(GetInt(1), section.Walls(GetInt(1)).Settings)
                                Reset_SoilSprings(GetInt(1), section.Walls(GetInt(1)).Settings)

                                LineLoad_WallIndexes(section.LineLoads, section, section.UseRightWall)
                                Surcharge_WallIndexes(section.Surcharges, section, section.UseRightWall)

                                Try
                                    If project.UniformSurcharges IsNot Nothing Then
                                        project.UniformSurcharges(GetInt(1)).PlaceWallIndexes(project.UniformSurcharges, section)
                                    End If
                                Catch ex As Exception

                                End Try

                                Try

                                    ' warningsChecked is changed before the tests run, so they are
                                    ' not repeated on later passes even if PerformPreWarningTests
                                    ' throws.
                                    If Not warningsChecked Then
                                        warningsChecked = (GetInt(0) And 255) <> 0

                                        PerformPreWarningTests(section, WarningChecks.WarningList, sectionIndex, GetInt(0) <> 0, project)

                                    End If
                                Catch ex As Exception

                                End Try

                                SoilrEINF_SetElementsAll(section, soilCode, codeIndex, project)

                                ThrustMode_ApplySettingsToDS(section, UnitConversions.ShowOrientation, UnitConversions.ZoomLevel, UnitConversions.PageWidth, UnitConversions.PageHeight, GetInt(1) <> 0, GetInt(1))

                                section.SetInclinedWallAngles()

                                AnalyzeAllFootingsWithPiles(section, sectionIndex, project.Footings, soilLayers, project)

                                stageMode = GetInt(1)

                                ' For each stage the result X of wall 1 is taken from
                                ' MyWall(GetInt(1)). With conventional analysis, the stage is
                                ' marked as spring-calculated and solved by CalculateStage.
                                For idx = GetInt(1) To section.GetNumberOfStages()
                                    section.Walls(GetInt(1)).Settings.RES.X = section.MyWall(GetInt(1)).X

                                    'RUN STAGES
                                    If section.UseConventional Then

                                        If logFile IsNot Nothing Then
                                            logFile.WriteMSG(Decode("", 59590) & idx & Decode("", 62636) & idx & Decode("", 63156))
                                        End If

                                        section.Walls(GetInt(1)).Stages(idx).SpringIsCalculated = GetInt(1) <> 0

                                        CalculateStage(idx, section.Walls(GetInt(1)).Settings, section.Walls(GetInt(1)).Stages(idx),
                                                       section.Supports2, section.Water(GetInt(1), idx), project.Borings(section.BoringIndex), sectionInfo, stageMode, soilLayers,
                                                       soilCode, section, statusBox, -1, sectionIndex, detailsBox, progressBar, progressOffset, section.UseCustomLineMode, mainForm, GetInt(1) <> 0, section.FootingCount,
                                                       section.Walls(GetInt(1)).MyWall, section.GetWallSection(GetInt(1), project), logFile, project)

                                    End If

                                    ' When the stage uses multiple codes, it records the current
                                    ' codeIndex as included with GetDouble(8) for springs or
                                    ' GetDouble(3) for conventional analysis.
                                    If section.Walls(GetInt(1)).Stages(idx).UseMultipleCodes Then
                                        If section.UseSprings Then
                                            section.Walls(GetInt(1)).Stages(idx).Mult_CodesIsIncludedSet(codeIndex, GetDouble(8))
                                        ElseIf section.UseConventional Then
                                            section.Walls(GetInt(1)).Stages(idx).Mult_CodesIsIncludedSet(codeIndex, GetDouble(3))
                                        End If
                                    End If
                                Next

                                ' wallOrder lists the walls from top to lowest elevation.
                                ' CalculateImpactStresses uses it when there is more than one
                                ' wall.
                                wallOrder = section.WallListFromTopToLowEL()

                                For wallNo As Integer = GetInt(0) To section.GetNumberOfWalls()
                                    section.Walls(wallNo).Settings.RES.X = section.MyWall(wallNo).X

                                    ' Each wall gets its own LEM analysis with the same soil
                                    ' layers, code set and codeIndex.
                                    AnalyzeLEMspecificWall(section, wallNo, soilLayers, soilCode, codeIndex, sectionIndex,
                                        sectionInfo,
                                        statusBox, detailsBox, progressBar, progressOffset, mainForm, logFile, project)

                                Next

                                If section.UseConventional Then

                                    If section.GetNumberOfWalls() > GetInt(1) Then
                                        Try
                                            CalculateImpactStresses(codeIndex, section.Supports2, soilLayers, sectionInfo, soilCode, section, statusBox, tipIndexes, sectionIndex, detailsBox, progressBar, progressOffset, section.UseCustomLineMode, supportNote, mainForm, GetInt(0) <> 0, section.FootingCount, wallOrder, logFile, project)

                                        Catch ex As Exception

                                        End Try

                                    End If

                                    If section.UseConventional Then
                                        ' Final support reactions are placed before the support
                                        ' checks read them.
                                        Place_SupportReactions_FINAL(section.Supports2, section.GetNumberOfStages())
                                        ' updateChecks starts from GetInt(1). Sections with
                                        ' ShapeType GetInt(2) get out-of-plane reaction adjustment
                                        ' and turn the checks off without springs. Right walls
                                        ' with springs also turn them off.
                                        updateChecks = (GetInt(1) And 255) <> 0
                                        If section.ShapeType = GetInt(2) Then
                                            Dim checker As New SoilReinforcement.StrutChecker
                                            checker.AdjustReactionForOutOfPlane(section.Supports2)
                                            If Not section.UseSprings Then
                                                updateChecks = (GetInt(0) And 255) <> 0
                                            End If
                                        End If

                                        If section.UseRightWall And If(section.UseSprings, 1, 0) = GetInt(1) Then updateChecks = (GetInt(0) And 255) <> 0

                                        If updateChecks Then
                                            UpdateSupportChecks(section, statusBox, GetInt(1), codeIndex, soilCode, sectionIndex, section.UseCustomLineMode, waterMessage, supportNote, logFile, project)
                                        End If
                                    End If

                                    ' CHECK MULTIWALL DEADMAN
                                    If section.UseRightWall AndAlso section.UseConventional Then
                                        ExamineDeadManWallSafetyFactors(section, GetInt(0) <> 0, project.Borings(section.BoringIndex), codeIndex, GetInt(1),
                                            statusText, deadmanNote, GetInt(1) <> 0, GetInt(0) <> 0, soilLayers, project)
                                    End If

                                    ' The capacity-based rotation check and the toe optimization
                                    ' run only for non-statistical conventional analysis. Wall
                                    ' capacities are worked out from the last wall down to the
                                    ' first before the rotation safety factor is recalculated.
                                    If Not section.STAT_Use AndAlso section.UseConventional Then

                                        If DesignSectionUsesWallCapacityForFSrotLEM(section) Then

                                            Try
                                                For wallNo As Integer = section.GetNumberOfWalls() To GetInt(1) Step -1
                                                    Calculate_DesignSectionWallCapacities(section, soilCode, stageCount, wallNo, statusBox, sectionIndex,
                                                             codeIndex, section.UseCustomLineMode,
                                                         section.DoNotPerformStructuralDesign, project.Walls, GetInt(1) <> 0, logFile, project)
                                                Next
                                            Catch ex As Exception

                                            End Try

                                            Recalculate_ToeFS_Rotation_LEM(section)
                                        End If

                                        'toe embedment optimization
                                        If section.AnalysisSettings.Use_Toe_FS And optimizationCount < GetInt(3) And If(section.UseSprings, 1, 0) = GetInt(1) Then

                                            stageMode = GetInt(1)

                                            Dim optimizer As New ToeEmbedmentOptimizer

                                            Dim optimized As Boolean = optimizer.Optimize_ToeEmbedment(project.Borings(section.BoringIndex), section.AnalysisSettings, stageMode, soilLayers, soilCode, section, statusBox, tipIndexes(toeWallIndex), sectionIndex, detailsBox, progressBar, progressOffset, section.UseCustomLineMode, mainForm, tipIndexes, soilLayers, logFile, project)

                                            ' A second wall is optimized only when Walls.Count
                                            ' equals GetInt(3) and SecondWallCanOptEmbed allows
                                            ' it. It uses stage mode GetInt(0) and the tipIndexes
                                            ' entry GetInt(0).
                                            If section.Walls.Count = GetInt(3) AndAlso section.SecondWallCanOptEmbed() Then
                                                Dim secondOptimized As Boolean = optimizer.Optimize_ToeEmbedment(project.Borings(section.BoringIndex), section.AnalysisSettings, GetInt(0), soilLayers, soilCode, section, statusBox, tipIndexes(GetInt(0)), sectionIndex, detailsBox, progressBar, progressOffset, section.UseCustomLineMode, mainForm, tipIndexes, soilLayers, logFile, project)
                                            End If

                                            optimizationCount += GetInt(0)

                                            ' A successful optimization changes the embedment, so
                                            ' wall activations are set again before the pass
                                            ' restarts.
                                            If optimized Then
                                                section.SetStageWallActivations()
                                                Continue While
                                            End If

                                            ' When the optimizer reports no change, the user is
                                            ' warned by beep, status text, log and, when allowed,
                                            ' a message box. The pass still restarts.
                                            Beep()
                                            statusText = Decode("", 60849)

                                            Update_TXTbox(detailsBox, statusText)

                                            If Not IsEnabled Then
                                                If showMessages AndAlso Not WallDesign.SuppressMessages Then
                                                    MsgBox(SelectConfigTextByIndex(GetInt(917)), GetInt(1), SelectConfigTextByIndex(GetInt(918)))
                                                End If
                                            End If

                                            If logFile IsNot Nothing Then
                                                logFile.WriteMSG(statusText)
                                            End If

                                            Continue While

                                        End If

                                        ' An invalid geometry flag sends the section to automatic
                                        ' LEM redesign with the settings captured before the
                                        ' passes began.
                                        If Not UnitConversions.IsGeometryValid Then
                                            PerformAutoDesignLEM(section, statusBox, redesignSettings, codeIndex, detailsBox, logFile, project)
                                        End If

                                    End If

                                End If

                                Try

                                    UnitConversions.ShowEnvelope = GetInt(1) <> 0

                                    If UnitConversions.ShowEnvelope Then

                                        ' counter starts at -1 and grows by GetInt(0) for each
                                        ' active stage of each wall where CheckIsLevel reports a
                                        ' level on either side, using -1 and GetInt(0) as the side
                                        ' argument. RES.bb(idx) holds the excavation index for
                                        ' that check.
                                        counter = -1
                                        For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()

                                            For idx = GetInt(1) To section.GetNumberOfStages()

                                                Try

                                                    If section.BaseWallIsActive(wallNo, idx) Then

                                                        section.Walls(wallNo).Settings.RES.bb(idx) = Find_iExc(section.Walls(GetInt(1)).Settings, section.Walls(wallNo).Stages(idx))

                                                        If CheckIsLevel(section.Walls(wallNo).Stages(idx), section.Walls(wallNo).Settings, -1, GetDouble(11), section.Walls(wallNo).Settings.RES.bb(idx)) Then
                                                            counter += GetInt(0)
                                                        End If

                                                        If CheckIsLevel(section.Walls(wallNo).Stages(idx), section.Walls(wallNo).Settings, GetInt(0), GetDouble(11), section.Walls(wallNo).Settings.RES.bb(idx)) Then
                                                            counter += GetInt(0)
                                                        End If

                                                    End If

                                                Catch ex As Exception

                                                End Try

                                            Next

                                        Next

                                        If counter >= GetInt(1) AndAlso Not WallDesign.SuppressMessages Then
                                            ' idx is reused to hold the message-box result.
                                            ' ShowEnvelope is set again only when the answer
                                            ' equals GetInt(17) and ShowEnvelope is already set.
                                            idx = MsgBox(Decode("", 59734), GetInt(15), UnitConversions.AppTitle & Decode("", 61013))
                                            UnitConversions.ProjectName = Decode("", 58571)

                                            If logFile IsNot Nothing Then
                                                logFile.WriteMSG(Decode("", 63537) & UnitConversions.ProjectName)
                                            End If
                                            Update_TXTbox(statusBox, UnitConversions.ProjectName)
                                            statusText = UnitConversions.ProjectName
                                            Update_TXTbox(detailsBox, statusText)

                                            If If(idx = GetInt(17), 1, 0) = GetInt(1) And UnitConversions.ShowEnvelope Then
                                                UnitConversions.ShowEnvelope = GetInt(1) <> 0
                                            End If

                                        End If
                                    End If

                                    If section.UseSprings Then

                                        appendRevision = (GetInt(0) And 255) <> 0
                                        statusText = UnitConversions.ProjectFolder & Decode("", 60536) & SlopeStability.TertiaryLabel & CStr(sectionIndex)

                                        If UnitConversions.ShowRevision Then
                                            statusText = SlopeStability.AlternateFolder & SlopeStability.TertiaryLabel & CStr(sectionIndex)
                                            If appendRevision Then
                                                statusText = SlopeStability.AlternateFolder & CStr(sectionIndex) & Decode("", 61823) & SlopeStability.TertiaryLabel & CStr(sectionIndex)
                                            End If
                                        End If

                                        progressTotal = GetInt(1)
                                        If section.UseConventional Then
                                            progressTotal = (section.GetNumberOfStages() + GetInt(0)) * (section.GetNumberOfWalls() + GetInt(0))
                                        End If

                                        progressTotal = progressOffset + progressTotal

                                        Update_TXTbox(detailsBox, Decode("", 62075) & sectionIndex & Decode("", 59952) & section.Name & Decode("", 58171))

                                        If logFile IsNot Nothing Then
                                            logFile.WriteMSG(Decode("", 57537) & CStr(sectionIndex) & Decode("", 59952) & section.Name)
                                        End If

                                        Dim includeCodes As Integer = GetInt(1)
                                        Dim add = New SoilReinforcement.StrutChecker

                                        ' In the spring branch, reactions for ShapeType GetInt(2)
                                        ' get the out-of-plane adjustment, and thermal loads are
                                        ' passed to the supports for all stages.
                                        If section.ShapeType = GetInt(2) Then
                                            add.AdjustReactionForOutOfPlane(section.Supports2)
                                        End If

                                        add.PassThermalLoadsToSupportsAllStages(section.Supports2, GetInt(0) <> 0, project)

                                        If includeCodes <> 0 Then
                                            For idx = GetInt(1) To section.GetNumberOfStages()

                                                ' The inclusion value is -1 only when the stage was
                                                ' spring-calculated and GetInt(1) = 0 also holds,
                                                ' because comparison binds before And; otherwise it
                                                ' is 0. A right wall takes the same value from wall
                                                ' 1's stage.
                                                section.Walls(GetInt(1)).Stages(idx).Mult_CodesIsIncludedSet(codeIndex, -If(section.Walls(GetInt(1)).Stages(idx).SpringIsCalculated And GetInt(1) = 0, 1, 0))

                                                If section.UseRightWall Then
                                                    section.Walls(GetInt(0)).Stages(idx).Mult_CodesIsIncludedSet(codeIndex, -If(section.Walls(GetInt(1)).Stages(idx).SpringIsCalculated And GetInt(1) = 0, 1, 0))
                                                End If

                                            Next
                                        End If

                                        statusText = Decode("", 61177)

                                        ' The report gets one line per stage, with different
                                        ' wording for stages that were and were not
                                        ' spring-calculated. It is shown in detailsBox and logged.
                                        For idx = GetInt(1) To section.GetNumberOfStages()

                                            If Not section.Walls(GetInt(1)).Stages(idx).SpringIsCalculated Then
                                                statusText = statusText & Decode("", 57704) & CStr(idx) & Decode("", 62781) & section.Walls(GetInt(1)).Stages(idx).Name & Decode("", 61126)
                                            Else
                                                statusText = statusText & Decode("", 57704) & CStr(idx) & Decode("", 59428) & section.Walls(GetInt(1)).Stages(idx).Name & Decode("", 58693)
                                            End If

                                        Next

                                        Update_TXTbox(detailsBox, statusText)

                                        If logFile IsNot Nothing Then
                                            logFile.WriteMSG(Decode("", 63537) & statusText)
                                        End If

                                    End If

                                    ' INITIALIZE the FE analysis
                                    useFeResults = GetInt(0) <> 0
                                    ' With FE and AutoSave, the FE results are loaded and the wall
                                    ' capacities further down use them. Thermal loads are passed
                                    ' to the supports again after the load.
                                    If section.UseFE() And UnitConversions.AutoSave Then
                                        useFeResults = GetInt(1) <> 0
                                        section.loadFEM(sectionIndex, section, soilLayers, logFile)

                                        Dim add = New SoilReinforcement.StrutChecker
                                        add.PassThermalLoadsToSupportsAllStages(section.Supports2, GetInt(0) <> 0, project)

                                    End If

                                    If UnitConversions.AutoSave Then

                                        ' Support element results are amplified for factors only
                                        ' with FE, AutoSave and more than GetInt(1) entries in
                                        ' Surcharges2.
                                        If section.UseFE() AndAlso section.Surcharges2.Count > GetInt(1) Then
                                            AmplifySupportElementResultsDueToFactors(section, GetInt(0) <> 0)
                                        End If

                                    End If

                                    ResetSupportInactiveReactions(section)

                                    If section.UseFE() Or section.UseSprings Then
                                        CalculateNetLoadsOnAllWalls(section)
                                    End If

                                    ' Wall capacities run from the last wall down to the first,
                                    ' after the inactive reactions are zeroed and the net loads
                                    ' are worked out.
                                    For wallNo As Integer = section.GetNumberOfWalls() To GetInt(1) Step -1
                                        Calculate_DesignSectionWallCapacities(section, soilCode, stageCount, wallNo, statusBox, sectionIndex,
                                                     codeIndex, section.UseCustomLineMode,
                                                 section.DoNotPerformStructuralDesign, project.Walls, useFeResults, logFile, project)
                                    Next

                                Catch ex As Exception

                                End Try

                                Try
                                    If section.Beams.Count <> 0 Then
                                        If logFile IsNot Nothing Then
                                            logFile.WriteMSG(Decode("", 58616))
                                        End If

                                        ' The first beam solves all wale beams of the section,
                                        ' using the section's steel code record and concrete
                                        ' material code.
                                        section.Beams(GetInt(1)).SolveWaleBeams(section.Beams, section, project.DesignLoads,
                                                         codeIndex, sectionIndex, SteelCodes.CodeRecords(section.SteelCodeIndex), SlabDesign.MaterialCodes(section.ConcCodeIndex), logFile, project)

                                    End If
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Support element capacities use boringCopy and the
                                    ' waterMessage filled during setup. An exception is caught and
                                    ' the pass continues.
                                    CalculateSupportElementCapacities(section, soilCode, boringCopy, soilLayers, sectionIndex, section.UseCustomLineMode, GetInt(1) <> 0, waterMessage, supportNote, section.UseFE(), project)
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Unlike most steps, a failure here is shown to the user in a
                                    ' message box unless IsEnabled is set.
                                    HeelBlocks_Analyze(section, soilLayers, codeIndex, project)
                                Catch ex As Exception
                                    If Not IsEnabled Then

                                        MsgBox(ex.ToString, GetInt(1), SelectConfigTextByIndex(GetInt(919)))

                                    End If
                                End Try

                                CalculateEnvelopes(section, sectionIndex, GetInt(0) <> 0, GetInt(0) <> 0, logFile, project)

                                Try
                                    ' Geotechnical axial capacity of the wall uses the first pile
                                    ' settings entry for both the settings object and the bond
                                    ' flag, then sets the local ratio envelopes.
                                    useBonds = PileAnalysis.PileSettingsList(GetInt(1)).UseBonds

                                    PileAnalysis.PileSettingsList(GetInt(1)).WallAxial_CalcGeoAxial(section, PileAnalysis.PileSettingsList(GetInt(1)), soilLayers, project.Borings(section.BoringIndex), useBonds, logFile, project)

                                    PileAnalysis.PileSettingsList(GetInt(1)).WallAxial_SetLocalRatEnvelopes(section)

                                Catch ex As Exception

                                End Try

                                CalcWaterFlowNetFE(section, codeIndex, boringCopy, soilLayers, logFile, project)

                                CalculateSlopeDS(section, statusBox, soilLayers, soilCode, mainForm, logFile, GetInt(1) <> 0, project, boringCopy)

                                SlopeStability2.SlopeAnalysis.AnalyzeSlopeStabilityMobilizationMSE_LEM(section, boringCopy, soilLayers, project, soilCode, codeIndex)

                                If logFile IsNot Nothing Then
                                    logFile.WriteMSG(Decode("", 58171) & deadmanNote & Decode("", 59655))
                                End If

                                ' waterMessage is cleared here, so later passes hand an empty
                                ' message to the support checks and capacities.
                                waterMessage = ""

                                CalculateCloughAndSettlements(section, statusBox, soilLayers, soilCode, deadmanNote, supportNote, sectionIndex, logFile, project)

                                ' Settlements of both walls are combined only for a right wall in
                                ' a section with more than GetInt(1) walls.
                                If section.UseRightWall And section.GetNumberOfWalls() > GetInt(1) Then
                                    UnitConversions.ProjectName = Decode("", 63320)
                                    Update_TXTbox(statusBox, UnitConversions.ProjectName)

                                    If logFile IsNot Nothing Then
                                        logFile.WriteMSG(Decode("", 57542))
                                    End If

                                    Combine_Settlements_DS(section, GetInt(0) <> 0)
                                End If

                                ' Stage statistics are collected per wall only during first-pass
                                ' statistical iterations, after all results of the pass exist.
                                If section.STAT_Use And If(firstPass, 1, 0) = GetInt(1) Then
                                    UnitConversions.ProjectName = Decode("", 59263)
                                    Update_TXTbox(statusBox, UnitConversions.ProjectName)

                                    If logFile IsNot Nothing Then
                                        logFile.WriteMSG(Decode("", 63593) & UnitConversions.ProjectName)
                                    End If

                                    For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()

                                        CALC_StageStatistics(section.Walls(wallNo).Stages, section.Walls(wallNo).Settings, section.Supports2, iteration, section.UseSprings, logFile, section)

                                    Next

                                End If

                                ' A non-statistical run leaves the inner loop after one pass.
                                ' Statistical runs add GetInt(0) to iteration, clear firstPass
                                ' when it equals STAT_nITER, and stop once it exceeds STAT_nITER +
                                ' GetInt(0).
                                If Not section.STAT_Use Then Exit While

                                iteration += GetInt(0)
                                If iteration = section.STAT_nITER Then
                                    firstPass = GetInt(0) <> 0
                                ElseIf iteration > section.STAT_nITER + GetInt(0) Then
                                    Exit While
                                End If

                            End While

                            ' After the statistical passes, confidence levels are worked out per
                            ' wall. Each wall's node count is then trimmed to fit the moment
                            ' results before the moment envelope is recomputed.
                            If section.STAT_Use Then

                                UnitConversions.ProjectName = Decode("", 60275)
                                Update_TXTbox(statusBox, UnitConversions.ProjectName)

                                If logFile IsNot Nothing Then
                                    logFile.WriteMSG(Decode("", 59536) & UnitConversions.ProjectName)
                                End If

                                For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()
                                    CALC_ConfidenceLevels(section.Walls(wallNo).Stages, section.Walls(wallNo).Settings, section.Supports2, section.STAT_Confidence, section)
                                Next

                                For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()

                                    Try

                                        ' counter is the smaller of Nd and the moment upper bound.
                                        ' For example, Nd 50 and bound 45 give 45, and DepthValues
                                        ' and ElevationValues are resized to 0..45 with their
                                        ' leading values kept.
                                        counter = System.Math.Min(section.Walls(wallNo).MyWall.Nd,
                                                                  section.Walls(wallNo).Settings.RES.Moment.GetUpperBound(GetInt(1)))

                                        ReDim Preserve section.Walls(wallNo).Settings.RES.DepthValues(counter)
                                        ReDim Preserve section.Walls(wallNo).Settings.RES.ElevationValues(counter)

                                        section.Walls(wallNo).MyWall.Nd = counter

                                        If logFile IsNot Nothing Then
                                            logFile.WriteMSG(Decode("", 62802) & CStr(wallNo))
                                        End If

                                        Calculate_Menvelope(section.Walls(wallNo).Settings, section, GetInt(1) <> 0, GetInt(1) <> 0, section.Walls(wallNo).Stages, section.GetWallSection(wallNo, project), logFile, wallNo, project)

                                    Catch ex As Exception

                                    End Try

                                Next

                            End If

                            ' Composite envelopes are built only when multiple codes are used and
                            ' runCompositeEnvelopes is set; otherwise control goes to Jump1k
                            ' without copying code results.
                            If Not (section.Walls(GetInt(1)).Stages(GetInt(1)).UseMultipleCodes And runCompositeEnvelopes) Then
                                GoTo Jump1k
                            End If

                            Try

                                If logFile IsNot Nothing Then
                                    logFile.WriteMSG(Decode("", 58834))
                                End If

                                ' The wall1 and wall2 envelope and stage safety-factor arrays are
                                ' declared outside the loop and passed on every code run. They
                                ' reach the walls only after the last code.
                                Calculate_CompositeWallEnvelopes(section.Walls(GetInt(1)).Settings, wall1EnvA, wall1EnvB, wall1EnvC, wall1EnvD, wall1EnvE, GetInt(1) <> 0,
                                                        wall1StageFsA, wall1StageFsB, wall1StageFsC, wall1StageFsD, section.Walls(GetInt(1)).Stages, section,
                                                        GetInt(1), section.Walls(GetInt(1)).MyWall, project)

                            Catch ex As Exception

                            End Try

                            If section.UseRightWall And section.GetNumberOfWalls() > GetInt(1) Then
                                Try
                                    If logFile IsNot Nothing Then
                                        logFile.WriteMSG(Decode("", 61100))
                                    End If

                                    Calculate_CompositeWallEnvelopes(section.Walls(GetInt(0)).Settings, wall2EnvA,
                                                        wall2EnvB, wall2EnvC, wall2EnvD, wall2EnvE, GetInt(1) <> 0,
                                                        wall2StageFsA, wall2StageFsB, wall2StageFsC, wall2StageFsD, section.Walls(GetInt(0)).Stages, section,
                                                        GetInt(0), section.Walls(GetInt(0)).MyWall, project)
                                Catch ex As Exception
                                End Try
                            End If

                            Try

                                ' The support maximum and minimum arrays sized before the loop are
                                ' updated with this code's support results.
                                Calculate_RsupportMaxMin(section.Supports2, section.Walls(GetInt(1)).Stages, supportEnvA, supportEnvB, supportEnvC, supportEnvD, supportEnvE, supportEnvF,
                                                            section.UseSprings)

                            Catch ex As Exception

                            End Try

                            ' The outer loop ends once codeRunIndex reaches activeCodes.Count -
                            ' GetInt(0). Otherwise codeRunIndex is advanced, and node counts and
                            ' soil layers are restored from their saved sources, so the next code
                            ' starts from the same wall and soil data.
                            If codeRunIndex >= activeCodes.Count - GetInt(0) Then Exit While

                            codeRunIndex += GetInt(0)

                            If section.UseSprings Then

                                For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()
                                    section.Walls(wallNo).MyWall.Nd = savedWallNodes(wallNo)
                                Next

                            End If

                            For idx = GetInt(1) To project.Sleeves.Count - GetInt(0)
                                project.Sleeves(idx).CopyTo(soilLayers(idx), GetInt(1) <> 0, GetInt(1) <> 0)
                            Next

                        End While

                        ' Results are copied only when the code count was reached. The envelope
                        ' arrays go in as A, D, B, C, E and the stage arrays as D, C, A, B, which
                        ' differs from the composite call, so each array must keep its current
                        ' position.
                        If codeRunIndex = activeCodes.Count - GetInt(0) Then

                            Try

                                WallDesign.Copy_Results_ToWall(section.Walls(GetInt(1)).Settings, wall1EnvA, wall1EnvD, wall1EnvB, wall1EnvC, wall1EnvE, GetInt(0) <> 0, section.Walls(GetInt(1)).Stages,
                                                        GetInt(0) <> 0, section, GetInt(1), section.Walls(GetInt(1)).MyWall, project)

                                Copy_Results_ToStageFS(section.Walls(GetInt(1)).Stages, wall1StageFsD, wall1StageFsC,
                                                        wall1StageFsA, wall1StageFsB)

                                If section.UseRightWall And section.GetNumberOfWalls() > GetInt(1) Then

                                    WallDesign.Copy_Results_ToWall(section.Walls(GetInt(0)).Settings, wall2EnvA, wall2EnvD,
                                               wall2EnvB, wall2EnvC, wall2EnvE, GetInt(0) <> 0, section.Walls(GetInt(0)).Stages, GetInt(0) <> 0, section, GetInt(0),
                                                       section.Walls(GetInt(0)).MyWall, project)

                                    Copy_Results_ToStageFS(section.Walls(GetInt(0)).Stages, wall2StageFsD, wall2StageFsC,
                                                wall2StageFsA, wall2StageFsB)
                                End If

                                ' After the composite results are copied, each wall is trimmed to
                                ' fit its moment results and its moment envelope is recomputed, as
                                ' is done after statistical runs.
                                For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()

                                    Try

                                        counter = System.Math.Min(section.Walls(wallNo).MyWall.Nd,
                                                                  section.Walls(wallNo).Settings.RES.Moment.GetUpperBound(GetInt(1)))

                                        ReDim Preserve section.Walls(wallNo).Settings.RES.DepthValues(counter)
                                        ReDim Preserve section.Walls(wallNo).Settings.RES.ElevationValues(counter)

                                        section.Walls(wallNo).MyWall.Nd = counter

                                        If logFile IsNot Nothing Then
                                            logFile.WriteMSG(Decode("", 59215) & CStr(wallNo))
                                        End If

                                        Calculate_Menvelope(section.Walls(wallNo).Settings, section, GetInt(1) <> 0, GetInt(1) <> 0, section.Walls(wallNo).Stages, section.GetWallSection(wallNo, project), logFile, wallNo, project)

                                    Catch ex As Exception

                                    End Try

                                Next

                            Catch ex As Exception

                            End Try

                            Try

                                ' Support reactions take the envelope values held across all
                                ' codes, and then the support envelopes are recalculated from
                                ' them.
                                Copy_EnvelopesToSupportReactions(section.Supports2, section.Walls(GetInt(1)).Stages, supportEnvA, supportEnvB, supportEnvC, supportEnvD, supportEnvE, supportEnvF, section)

                            Catch ex As Exception

                            End Try

                            Try
                                If logFile IsNot Nothing Then
                                    logFile.WriteMSG(Decode("", 58159))
                                End If

                                Calculate_RsupportEnvelopes(section.Supports2, section, logFile)
                            Catch ex As Exception

                            End Try

                            Try

                                If logFile IsNot Nothing Then
                                    logFile.WriteMSG(Decode("", 61043))
                                End If

                                ' The first soil nail and the first control point each compute
                                ' envelopes for their whole list and set the initial global
                                ' envelopes. A section without these items ends in the catch.
                                section.SoilNails(GetInt(1)).Calculate_Envelopes(section.SoilNails, section, logFile)
                                section.SoilNails(GetInt(1)).SetInitialGlobalEnvelopes(section.SoilNails)

                            Catch ex As Exception

                            End Try

                            Try

                                If logFile IsNot Nothing Then
                                    logFile.WriteMSG(Decode("", 59399))
                                End If

                                section.ControlPoints(GetInt(1)).Calculate_Envelopes(section.ControlPoints, section, logFile)
                                section.ControlPoints(GetInt(1)).SetInitialGlobalEnvelopes(section.ControlPoints)

                            Catch ex As Exception

                            End Try

                            Try
                                ' Capacities use FE results only when FE is on. Net wall loads are
                                ' recalculated first, and walls are handled from last to first as
                                ' in the pass.
                                useFeCapacities = GetInt(0) <> 0
                                If section.UseFE() Then
                                    useFeCapacities = GetInt(1) <> 0
                                End If
                                If section.UseFE() Or section.UseSprings Then CalculateNetLoadsOnAllWalls(section)

                                For wallNo As Integer = section.GetNumberOfWalls() To GetInt(1) Step -1
                                    If logFile IsNot Nothing Then
                                        logFile.WriteMSG(Decode("", 61681) & CStr(wallNo))
                                    End If

                                    Calculate_DesignSectionWallCapacities(section, soilCode, stageCount, wallNo, statusBox, sectionIndex,
                                                                 codeIndex, section.UseCustomLineMode,
                                                             section.DoNotPerformStructuralDesign, project.Walls, useFeCapacities, logFile, project)

                                Next

                            Catch ex As Exception

                            End Try

                            Try
                                section.Anchors(GetInt(1)).SetEnvelopes(section.Anchors, section)
                            Catch ex As Exception
                            End Try

                        End If

Jump1k:
                        ' Jump1k is reached after the code results are copied, or directly when no
                        ' code could run or composite envelopes are not built. Both calculated
                        ' flags are set from GetInt(0) <> 0.
                        section.IsCalculated = GetInt(0) <> 0

                        UnitConversions.IsCalculated = GetInt(0) <> 0

                        WallDesign.CalculateBucklingHoop_DesignSection(section, logFile, project)

                        Try

                            ' A failure in expense tracking is reported in detailsBox and the log,
                            ' and in a message box when IsEnabled is False. The cost calculations
                            ' still run afterwards.
                            ConstructionTeamXml.GenerateExpenseTracking(ConstructionTeamXml.CurrentSeries, ConstructionTeamXml.ExpenseGroups)

                        Catch ex As Exception

                            statusText = SelectConfigTextByIndex(GetInt(920))

                            If Not IsEnabled Then

                                MsgBox(ex.ToString, GetInt(1), SelectConfigTextByIndex(GetInt(920)))

                            End If

                            statusText &= Decode("", 58171)

                            Update_TXTbox(detailsBox, statusText)

                            If logFile IsNot Nothing Then
                                logFile.WriteMSG(Decode("", 58992))
                            End If
                        End Try

                        Try

                            COST_PerformAllCalculationsForDesignSection(section, statusBox, detailsBox, soilCode, soilLayers, logFile, project)

                        Catch ex As Exception

                        End Try

                        ' For statistical runs, each wall's entry of SectionFlags is set from
                        ' DET_ReqWall, using the array sized earlier.
                        If section.STAT_Use Then
                            Try
                                For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()

                                    section.SectionFlags(wallNo) = WallDesign.DET_ReqWall(section.Walls(wallNo).Settings, section.Walls(wallNo).Stages,
                                                  section.Walls2(wallNo), section.Supports2, section.AnalysisSettings, section.ProjectInfo, section.STAT_AutoSTRconfidence, section, codeIndex, wallNo, section.GetWallSection(wallNo, project), section.Walls(wallNo).MyWall, logFile, project)

                                Next
                            Catch ex As Exception

                            End Try

                        End If

                        Try
                            WarningChecks.PerformPostAnalysisWarningChecks(section, section.ExtraLayers, WarningChecks.WarningList, sectionIndex, project)
                        Catch ex As Exception
                        End Try

                        Try
                            ' Tip resistances are computed only for spring analysis, using
                            ' boringCopy and the working soil layers.
                            If section.UseSprings Then
                                section.CalculateTipResistances(GetInt(1), soilLayers, boringCopy, project)
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            AnalyzeAllFootingsWithPilesForSOEimpact(section, sectionIndex, project.Footings, soilLayers, project)
                        Catch ex As Exception

                        End Try

                        Try

                            If UnitConversions.RoundResults Then
                                section.FemStageList.CalculateForHYDfractureForAllLinesOnDS(section, soilLayers, project, sectionIndex)
                            End If

                        Catch ex As Exception

                        End Try

                        Try

                            Examine_CalculationStateDesignSection(section)

                        Catch ex As Exception

                        End Try

                        Try
                            ' Node counts kept before the passes are written back only for RT
                            ' walls, and only when conventional, spring and FE analysis are all
                            ' on. These are the same conditions under which some of them were
                            ' stored.
                            If section.UseConventional And If(section.UseSprings, 1, 0) = GetInt(1) And If(section.UseFE(), 1, 0) = GetInt(1) Then

                                For wallNo As Integer = GetInt(1) To section.GetNumberOfWalls()
                                    If section.Walls(wallNo).MyWall.UseRT_Wall Then
                                        section.Walls(wallNo).MyWall.Nd = savedNodeCounts(wallNo)
                                    End If
                                Next

                            End If
                        Catch ex As Exception

                        End Try

                    End If

                End If

            End If

            ' Reached on every path except the early module Exit Sub exits, including when the
            ' zero-stage or version check stopped the analysis.
            StageIndexes.Remove(sectionIndex)

        End Sub

        ''' <summary>
        ''' After the analysis of a section, a support that is not active at a stage carries no load
        ''' there: its support loads (AxialForces, AxialForces2) of those stages are set to zero, before
        ''' the net loads on the walls and the wall capacities are worked out from them.
        ''' </summary>
        Private Shared Sub ResetSupportInactiveReactions(ByRef section As SummaryTableBuilder.DesignSection)
            ' Supports without an IsActive array are skipped. Stages are taken from IsActive's
            ' bounds, and each load array is checked separately. For example, IsActive 0..3 with
            ' AxialForces 0..2 and stage 3 inactive zeroes only AxialForces2(3).
            For Each support As SoilReinforcement.Support In section.Supports2
                If support.IsActive Is Nothing Then Continue For
                For stage As Integer = 0 To support.IsActive.GetUpperBound(0)
                    If support.IsActive(stage) Then Continue For
                    ' The bound check lets a load array be shorter than IsActive without raising
                    ' an error; stages beyond its end are left untouched.
                    If support.AxialForces IsNot Nothing AndAlso stage <= support.AxialForces.GetUpperBound(0) Then support.AxialForces(stage) = 0
                    If support.AxialForces2 IsNot Nothing AndAlso stage <= support.AxialForces2.GetUpperBound(0) Then support.AxialForces2(stage) = 0
                Next
            Next
        End Sub

    End Class

End Module
