Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Updates the design of every support element in Surcharges2 for one index, BoringNumber;
        ''' the stage-loop overload passes its stage there. Each element is first tied to a wall:
        ''' the wall of the support found by its ConnectStartItemTag, or wall 0 when none is found.
        ''' Piles get an all-stage capacity analysis only when BoringNumber is 0. Other elements are
        ''' redesigned and their three running maxima raised.
        ''' </summary>
        Public Shared Sub CalculateSupportElementCapacities(ByRef pr As SummaryTableBuilder.DesignSection, ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet, ByRef BoringItem As BoringHelpers.Boring,
                                                            ByRef MyProgressor As List(Of EarthPressure.SoilLayer2), ByVal UserSoilCode As Integer,
                                                            ByVal SupportLoadingIsEctivePilesAreSleeved As Boolean,
                                                            ByRef SheetPilesHtml_Done As Boolean, ByRef Coh_ As String,
                                                            ByRef Phi_ As String, ByRef BoringNumber As Integer, ByRef AddNotes As Boolean,
                                                            ByRef Xml1 As CountryLookup.ProjectModel)
            Dim Pile As PileAnalysisModule.PileAnalyzer
            For Each SE As SupportElements.SupportElement In pr.Surcharges2
                Dim w As WallAnalysis.RetainingWall
                Dim s As SoilReinforcement.Support = pr.CalculationOptions.ReturnSupportFromTag(pr, SE.ConnectStartItemTag)
                ' WallIndexEnd is cleared to -1 on every element before WallIndex is set from the
                ' matched support or to 0.
                SE.MySupport.WallIndexEnd = -1
                If s IsNot Nothing Then
                    w = pr.Walls(s.WallIndex).MyWall
                    SE.MySupport.WallIndex = s.WallIndex
                Else
                    'no strutter found, assigne to 1st wall
                    w = pr.Walls(0).MyWall
                    SE.MySupport.WallIndex = 0
                End If

                ' Each pile gets a new PileAnalyzer that runs CalculatePileCapacityAllStages. A
                ' stage loop over this routine therefore analyses piles at most once, on the pass
                ' where BoringNumber is 0.
                If SE.Type = enumSupportElementType.Pile Then
                    If BoringNumber = 0 Then
                        Pile = New PileAnalysisModule.PileAnalyzer
                        Pile.CalculatePileCapacityAllStages(pr, SE, MyProgressor, 0, AddNotes, Xml1, False, False)
                    End If
                Else
                    SoilReinforcement.UpdateSingleSupportDesign(SE.MySupport, BoringNumber, w, BoringItem,
                                                                pr.ProjectInfo.UnitSystem,
                                                                MyProgressor, SoilCodes, pr, UserSoilCode,
                                                                SupportLoadingIsEctivePilesAreSleeved,
                                                                SheetPilesHtml_Done, Coh_, Phi_, Xml1, AddNotes)
                    ' These are running maxima across calls: each is compared with this index's
                    ' entry, so this routine never lowers them and they hold the largest value
                    ' seen so far.
                    SE.MySupport.StressCheckMax = Math.Max(SE.MySupport.StressCheckMax, SE.MySupport.StressCheck(BoringNumber))
                    SE.MySupport.StressLimitB = Math.Max(SE.MySupport.StressLimitB, SE.MySupport.SubgradeReactions(BoringNumber))
                    SE.MySupport.LoadFactor = Math.Max(SE.MySupport.LoadFactor, SE.MySupport.UtilizationStr(BoringNumber))
                End If
            Next SE
        End Sub

        ''' <summary>
        ''' Runs the 3D pile analysis for each excavation group, but only when excavations exist,
        ''' there is at least one, and some group has piles. One shared analyzer is prepared
        ''' (allowable loads, concrete codes, SetMPlsForNonHelicalSections for the first design
        ''' section). The sleeves list is copied into PilesMohr once, and groups with more than 20
        ''' piles are analysed in parallel chunks.
        ''' </summary>
        Public Shared Sub SupportElementGroupsPerformCapFEM3D(ByRef Project As CountryLookup.ProjectModel)
            If Not Project.Excavations Is Nothing Then

                If Project.Excavations.Count <> 0 AndAlso Project.HasPilesInSupportElementGroups() Then
                    Dim FEM3D As New PileAnalysisModule4.PileAnalyzer
                    FEM3D.AllowableLoads = True
                    Dim nStages = Project.NonHelicalSections.Count
                    For i = 1 To nStages
                        ' A property read late-bound through CallByName, under a name produced by
                        ' TextDecoder, decides each section. Only when its value is neither 3 nor
                        ' 4 is ConcCode called with the first design section's ConcCodeIndex; the
                        ' property is read twice per section.
                        If Not (CallByName(Project.NonHelicalSections(i - 1), TextDecoder.Decode("", 62876), CallType.Get) = 3 Or
                                CallByName(Project.NonHelicalSections(i - 1), TextDecoder.Decode("", 62876), CallType.Get) = 4) Then
                            Project.NonHelicalSections(i - 1).ConcCode(Project.DesignSections(0).ConcCodeIndex)
                        End If
                    Next
                    FEM3D.SetMPlsForNonHelicalSections(Project.DesignSections(0), Project)
                    Dim PilesMohr As List(Of EarthPressure.SoilLayer2)
                    ' PilesMohr is filled once and shared by every group's sequential analysis.
                    EarthPressure.SoilLayer2.CopyArray(Project.Sleeves, PilesMohr, False, True)
                    ' ForceMultiThread is fixed at False, so the choice rests only on
                    ' GetNumberOfPiles() exceeding 20.
                    Dim ForceMultiThread As Boolean = False
                    For Each Et In Project.Excavations
                        If Et.GetNumberOfPiles() > 20 Or ForceMultiThread Then
                            Call SupportElementGroupPerformPileCAPFEM3D(Project, Et,
                                                                        FEM3D, PilesMohr, True)
                        Else
                            Call SupportElementGroupPerformPileCAPFEM3D(Project, Et,
                                                                        FEM3D, PilesMohr, False)
                        End If

                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Analyses one group's piles, either in sequence on the shared analyzer and PilesMohr, or
        ''' split into chunks of group_size that run as parallel tasks.
        ''' </summary>
        Public Shared Sub SupportElementGroupPerformPileCAPFEM3D(ByRef Project As CountryLookup.ProjectModel,
                                                     ByRef ElementGroup As SupportGroupUtils.SupportGroup,
                                                     ByRef FEM3D As PileAnalysisModule4.PileAnalyzer,
                                                     ByRef PilesMohr As List(Of EarthPressure.SoilLayer2),
                                                     ByVal MultiThread As Boolean)
            Const group_size As Integer = 20
            Dim Forces As Double()
            Dim Displacements As Double()
            ' Moments and Deflections are copied before any analysis, so every parallel task seeds
            ' its own analyzer from the same starting arrays.
            GeometryHelpers.Array_Copy(FEM3D.Moments, Forces)
            GeometryHelpers.Array_Copy(FEM3D.Deflections, Displacements)

            'Multithreading will be activated in case of more than 20 piles in the analyzed support Group
            If MultiThread = False Then
                SupportElementListPilePerformPileCAPFEM3D(Project, ElementGroup.Items, FEM3D, PilesMohr)
            Else


                Dim tasks As New List(Of Task)
                Dim upper_bnd = ElementGroup.Items.Count - 1
                ' Chunks are group_size consecutive items: 45 items give chunks 0–19, 20–39 and
                ' 40–44, each run by one task.
                For i As Integer = 0 To upper_bnd Step group_size
                    ' g is declared inside the loop, so each lambda captures its own list. A list
                    ' declared outside the loop would be shared by all tasks and changed while
                    ' they run.
                    Dim g As List(Of SupportElements.SupportElement) = New Generic.List(Of SupportElements.SupportElement)
                    For k = i To Math.Min(i + group_size - 1, upper_bnd)
                        g.Add(ElementGroup.Items(k))
                    Next
                    ' The task calls the three-argument overload, which builds its own analyzer
                    ' and works on CountryLookup.Project3D, not on the Project passed here.
                    tasks.Add(Task.Run(Sub() SupportElementListPilePerformPileCAPFEM3D(g, Forces, Displacements)))
                Next
                ' Blocks until every chunk's task has finished. That overload catches its own
                ' exceptions, so a failing chunk stops only its own remaining items.
                Task.WaitAll(tasks.ToArray())
            End If

        End Sub

        ''' <summary>
        ''' Sequential pile analysis on the given project with the caller's analyzer and PilesMohr.
        ''' Non-pile items are skipped, and each pile's output goes to its own Results.
        ''' </summary>
        Public Shared Sub SupportElementListPilePerformPileCAPFEM3D(ByRef Project As CountryLookup.ProjectModel,
                                                                    ByRef SupportItems As List(Of SupportElements.SupportElement),
                                                                    ByRef FEM3D As PileAnalysisModule4.PileAnalyzer,
                                                                    ByRef PilesMohr As List(Of EarthPressure.SoilLayer2))

            For Each Item In SupportItems
                If Item.Type = enumSupportElementType.Pile Then
                    ' The install method picks the analysis profile, except that
                    ' Direct_Cast_In_Place piles use the Direct_Drive_Open_End profile.
                    Dim PileAnalysisProfileIndex = Item.Footing.Element.MyPile.PileInstallMethod
                    If Item.Footing.Element.MyPile.PileInstallMethod = enumPile_Design_Cases.Direct_Cast_In_Place Then
                        PileAnalysisProfileIndex = enumPile_Design_Cases.Direct_Drive_Open_End
                    End If
                    Dim PileAnalysisProfile =
                            PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(PileAnalysisProfileIndex,
                                                                                              PileProfileModule.PileAnalysisProfiles,
                                                                                              Project.GeneralInfo)
                    ' The profile's options are overwritten for every pile: at-rest lateral
                    ' analysis, head rotation fixity from the footing's PileIsFixed, default DX
                    ' for the project, and settlement analysis switched on.
                    PileAnalysisProfile.Options.LateralAssume.AnalysisType = GROUNDWATER_ANALYSIS_TYPE.AT_REST
                    PileAnalysisProfile.Options.LateralAssume.HeadIsFixedForRotation = Item.Footing.PileIsFixed
                    PileAnalysisProfile.Options.LateralAssume.SetDefaultDX(Project.GeneralInfo)
                    PileAnalysisProfile.Options.PerformSettlementAnalysis = True
                    ' The boring is looked up with the element's X() for the first two coordinates
                    ' and 0 for the third.
                    Dim B As BoringHelpers.Boring = Project.GetBoringAtFEM3D(Item.Footing.Element.X(), Item.Footing.Element.X(), 0)
                    FEM3D.AnalyzeDeepEX(Project, PilesMohr, Project.DesignSections(0),
                                        Item.Footing.Element.MyPile, PileAnalysisProfile.Options, Item.Results, B,
                                        Nothing, Nothing, True, False, Nothing)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Per-task pile analysis. It makes a fresh PilesMohr copy of Project3D.Sleeves and a fresh
        ''' analyzer seeded from the Forces and Displacements snapshots, so tasks do not share these
        ''' two objects. The rest mirrors the sequential overload against CountryLookup.Project3D,
        ''' and any exception silently ends this chunk.
        ''' </summary>
        Public Shared Sub SupportElementListPilePerformPileCAPFEM3D(ByRef SupportItems As List(Of SupportElements.SupportElement),
                                                                    ByRef Forces As Double(),
                                                                    ByRef Displacements As Double())
            Dim PilesMohr As List(Of EarthPressure.SoilLayer2)
            Dim FEM3D As PileAnalysisModule4.PileAnalyzer
            Try
                EarthPressure.SoilLayer2.CopyArray(CountryLookup.Project3D.Sleeves, PilesMohr, False, True)
                FEM3D = New PileAnalysisModule4.PileAnalyzer
                GeometryHelpers.Array_Copy(Displacements, FEM3D.Deflections)
                GeometryHelpers.Array_Copy(Forces, FEM3D.Moments)
                FEM3D.AllowableLoads = True
                For Each Item In SupportItems
                    If Item.Type = enumSupportElementType.Pile Then
                        Dim PileAnalysisProfileIndex = Item.Footing.Element.MyPile.PileInstallMethod
                        If Item.Footing.Element.MyPile.PileInstallMethod = enumPile_Design_Cases.Direct_Cast_In_Place Then
                            PileAnalysisProfileIndex = enumPile_Design_Cases.Direct_Drive_Open_End
                        End If
                        Dim PileAnalysisProfile =
                                PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(PileAnalysisProfileIndex,
                                                                                                  PileProfileModule.PileAnalysisProfiles,
                                                                                                  CountryLookup.Project3D.GeneralInfo)
                        PileAnalysisProfile.Options.LateralAssume.AnalysisType = GROUNDWATER_ANALYSIS_TYPE.AT_REST
                        PileAnalysisProfile.Options.LateralAssume.HeadIsFixedForRotation = Item.Footing.PileIsFixed
                        PileAnalysisProfile.Options.LateralAssume.SetDefaultDX(CountryLookup.Project3D.GeneralInfo)
                        PileAnalysisProfile.Options.PerformSettlementAnalysis = True
                        Dim B As BoringHelpers.Boring = CountryLookup.Project3D.GetBoringAtFEM3D(Item.Footing.Element.X(), Item.Footing.Element.X(), 0)
                        FEM3D.AnalyzeDeepEX(CountryLookup.Project3D, PilesMohr, CountryLookup.Project3D.DesignSections(0),
                                            Item.Footing.Element.MyPile, PileAnalysisProfile.Options, Item.Results, B,
                                            Nothing, Nothing, True, False, Nothing)
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Reads the section's user soil code once and applies the stage-wise amplification to each
        ''' element in Surcharges2.
        ''' </summary>
        Public Shared Sub AmplifySupportElementResultsDueToFactors(ByRef designSection As SummaryTableBuilder.DesignSection, ByVal ApplyLoadFixity As Boolean)
            Dim SoilCode As Integer = designSection.Return_CurrentUserSoilCode()
            For Each Et In designSection.Surcharges2
                AmplifySupportElementResultsDueToFactors(designSection, SoilCode, ApplyLoadFixity, Et)
            Next
        End Sub
        ''' <summary>
        ''' For each stage where the element is active, that stage's temporary soil code set is
        ''' loaded and the F_DriveEarth of its first case becomes the factor. It is applied only
        ''' when ApplyLoadFixity is set and the factor is not 1.0. For example, 1.2 at stage 2 is
        ''' passed to AmplifyMomentShearAxialResults for stage 2, while 1.0 or a False flag leaves
        ''' the results unchanged.
        ''' </summary>
        Public Shared Sub AmplifySupportElementResultsDueToFactors(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef SoilCode As Integer, ByVal ApplyLoadFixity As Boolean, ByRef Et As SupportElements.SupportElement)
            Dim NumberOfStages = designSection.GetNumberOfStages()
            For Stage = 1 To NumberOfStages
                If Et.IsActive(Stage) Then
                    Dim SS As New SoilCodeDefaults.SoilCodeSet
                    designSection.Return_TempUserCode(Stage, SoilCode, SS)
                    Dim LoadFixity = 1.0
                    If ApplyLoadFixity Then
                        LoadFixity = SS.Cases(0).F_DriveEarth
                    End If
                    If ApplyLoadFixity And LoadFixity <> 1.0 Then
                        Et.AmplifyMomentShearAxialResults(Stage, LoadFixity)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' this procedure calculates the water flownet for the groundwater differences
        ''' </summary>
        Public Shared Sub CalcWaterFlowNetFE(ByRef pr As SummaryTableBuilder.DesignSection, ByRef SoilCode As Integer, ByRef B As BoringHelpers.Boring,
                                             ByRef SoilLayers As List(Of EarthPressure.SoilLayer2),
                                             ByRef Logger As FileUtilities.LogFile, ByRef Xml As CountryLookup.ProjectModel)
            ' The flow net is computed only when the section uses the FE method and neither the
            ' conventional nor the spring method.
            If pr.UseConventional = False And pr.UseSprings = False And pr.UseFE() Then
                Dim Info = pr.ProjectInfo
                Dim TempSoilSettings As New SoilCodeDefaults.SoilCodeSet

                Dim UseCustomLineMode = pr.UseCustomLineMode
                SoilCodeDefaults.Reset_SoilCode(TempSoilSettings)
                Dim NumberOfStages As Integer = pr.GetNumberOfStages()
                For i As Integer = 1 To NumberOfStages
                    ' Only stages whose first wall has water mode 3 are recomputed; other stages
                    ' keep their existing water pressures.
                    If pr.Walls(0).Stages(i).WaterData.Mode = 3 Then
                        pr.Return_TempUserCode(i, SoilCode, TempSoilSettings)
                        ' A failure in one stage's water calculation is swallowed, and the loop
                        ' goes on with the next stage.
                        Try
                            ' The flag is cleared before the water pressure call. With a right
                            ' wall, its flag is cleared too and, after a successful call, copied
                            ' from the left wall's flag, so both walls end with the same value.
                            pr.Walls(0).Stages(i).CalculateSoilLoadsFromThisWall = False

                            If pr.UseRightWall Then

                                pr.Walls(1).Stages(i).CalculateSoilLoadsFromThisWall = False

                                ' The two-wall routine takes both walls' stages and water data
                                ' together, with column list entry 0.
                                Call FlowBoundaryHelpers.Calculate_WaterPressures_2WALLS(i, pr.Walls(0).Settings,
                                                     pr.Walls(0).Stages(i),
                                                     pr.Walls(1).Stages(i),
                                                     pr.Walls(0).Stages(i).WaterData,
                                                     pr.Walls(1).Stages(i).WaterData, B, 0,
                                                     Info, SoilLayers,
                                                     SoilCodeDefaults.ColumnList(0), pr,
                                                     UseCustomLineMode, False, Logger, Xml)
                                pr.Walls(1).Stages(i).CalculateSoilLoadsFromThisWall = pr.Walls(0).Stages(i).CalculateSoilLoadsFromThisWall

                            Else

                                Call FlowBoundaryHelpers.Calculate_WaterPressures(i, pr.Walls(0).Settings,
                                                             pr.Walls(0).Stages(i),
                                                             pr.Walls(0).Stages(i).WaterData,
                                                             B, Info, SoilLayers,
                                                             SoilCodeDefaults.ColumnList(0), pr, UseCustomLineMode,
                                                             pr.Walls(0).MyWall, False, Logger, Xml)

                            End If
                        Catch ex As Exception


                        End Try


                    End If
                Next
            End If
        End Sub
    End Class

    Partial Public Class ToeEmbedmentOptimizer

        ''' <summary>
        ''' Instance counterpart of the module toe search. The critical stage is the one with the
        ''' smallest FS_Cantilever, chosen through this class's StageCriticalToeFS on wall WallCode.
        ''' The supported search runs first, and any exception falls back to this class's cantilever
        ''' search on the same stage.
        ''' </summary>
        Public Function Optimize_ToeEmbedment(ByRef B As BoringHelpers.Boring, ByRef Zq_inFEM3D As RedesignHelpers.RedesignSettings, ByVal WallCode As Integer,
                                              ByRef ErrorsOut As List(Of EarthPressure.SoilLayer2), ByRef Temp_Ss As SoilCodeDefaults.SoilCodeSet,
                                              ByRef WA As SummaryTableBuilder.DesignSection, ByRef Double_Tb As TextBox, ByVal CriticalState As Integer,
                                              ByRef eft As Integer, ByRef NotesForm As TextBox, ByRef pb As ProgressBar, ByRef ProgressPercent As Integer,
                                              ByRef cancel As Boolean, ByRef MainForm As HelixPile.FormMainNew, ByRef Step_EffectiveOverburdenForGammaSolver As Integer(),
                                              ByRef ErrorsDueToExternalCod As List(Of EarthPressure.SoilLayer2), ByRef ELProjectionArithmetic As FileUtilities.LogFile,
                                              ByRef XmlDeepEX As CountryLookup.ProjectModel) As Boolean
            Dim ProjectInfo = WA.ProjectInfo


            Dim ToeFS As Double
            Dim CriticalStage As Integer = StageCriticalToeFS(WA, WallCode)
            Dim Result As Boolean


            If Not ELProjectionArithmetic Is Nothing Then Call ELProjectionArithmetic.WriteMSG("Performing Toe Optimization" & ToeFS)


            Try
                Dim NumberOfSupports As Integer = WA.Supports2.Count - 1
                ' Step_EffectiveOverburdenForGammaSolver(CriticalStage) fills the progress value
                ' argument, and eft, NotesForm, pb and ProgressPercent fill the counter, text box,
                ' progress bar and ofp positions.
                Result = Optimize_ToeEmbedment_withSupports(CriticalStage, WA.Walls(WallCode).Settings,
                                                            WA.Walls(WallCode).Stages, WA.Walls(WallCode).GroundWater, XmlDeepEX.Borings(WA.BoringIndex),
                                                            WA.Supports2, WA.AnalysisSettings,
                                                            ProjectInfo, WallCode, ErrorsDueToExternalCod, Temp_Ss, WA, Double_Tb,
                                                            Step_EffectiveOverburdenForGammaSolver(CriticalStage), eft, NotesForm, pb,
                                                            ProgressPercent, WA.UseCustomLineMode, MainForm, ELProjectionArithmetic, XmlDeepEX)
            Catch ex As Exception
                Result = Optimize_ToeEmbedment_NoSupports(CriticalStage, WA.Walls(WallCode).Settings,
                                                          WA.Walls(WallCode).Stages, WA.Walls(WallCode).GroundWater, XmlDeepEX.Borings(WA.BoringIndex),
                                                          WA.AnalysisSettings,
                                                          ProjectInfo, WallCode, ErrorsDueToExternalCod, Temp_Ss, WA, Double_Tb,
                                                          Step_EffectiveOverburdenForGammaSolver(CriticalStage), eft, WA.UseCustomLineMode, NotesForm, pb,
                                                          ProgressPercent, MainForm, ELProjectionArithmetic, XmlDeepEX)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Zero-based cantilever toe search. It takes the toe from one Conventional_Method run,
        ''' then lowers it by Toe_DL per pass and rebuilds and reanalyses the stage until
        ''' FS_Cantilever reaches Toe_FS_Cantilever. Axial-capacity or stability failures force
        ''' another lowering first. Only that success returns True.
        ''' </summary>
        Private Function Optimize_ToeEmbedment_NoSupports(ByRef Stage As Integer, ByRef Solver As WallAnalysis.WallSolver,
                                                          ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef GroundWater As FlowBoundaryHelpers.FlowSettings,
                                                          ByRef B As BoringHelpers.Boring, ByRef ToeDesign As RedesignHelpers.RedesignSettings,
                                                          ByVal ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByVal WallCode As Integer,
                                                          ByRef ErrorsOut As List(Of EarthPressure.SoilLayer2), ByRef Temp_Ss As SoilCodeDefaults.SoilCodeSet,
                                                          ByRef WA As SummaryTableBuilder.DesignSection, ByRef Double_Tb As TextBox,
                                                          ByVal EffectiveOverburdenStep As Integer, ByVal eft As Integer, ByRef UseCustomLineMode As Boolean,
                                                          ByRef NotesForm As TextBox, ByRef pb As ProgressBar, ByRef ProgressPercent As Integer,
                                                          ByRef MainForm As HelixPile.FormMainNew, ByRef Logger As FileUtilities.LogFile,
                                                          ByRef XmlDeepEX As CountryLookup.ProjectModel) As Boolean
            Dim Iteration As Double
            Dim StageMessage As String
            Dim ToeElevation As Double
            Dim ToeStep As Double
            Dim MaxIterations As Integer = BinaryResources.GetInt(45)
            Dim Success As Boolean = False
            Dim MinDepth As Double = BinaryResources.GetDouble(60)
            Dim CurrentIteration As Integer = 0
            ' Unit systems 2 and up use a fixed depth margin of 1.0 above ProjectInfo.Bottom.
            If ProjectInfo.UnitSystem >= 2 Then
                MinDepth = 1.0
            End If
            ToeStep = ToeDesign.Toe_DL
            Dim SavedProgress As Integer
            Dim LengthIncrement As Double
            Dim MinStabilityFS As Double

            Conventional_Method(Stage, Solver, Stages(Stage), WA.Supports2, Stages(Stage).WaterData, B, ProjectInfo, WallCode,
                                ErrorsOut, Temp_Ss, WA, Double_Tb, EffectiveOverburdenStep, eft, CurrentIteration, StageMessage,
                                UseCustomLineMode, Stages(Stage).MyXML, MainForm, WA.Walls(WallCode).MyWall,
                                WA.GetWallSection(WallCode, XmlDeepEX), Logger, XmlDeepEX)
            ' The starting toe is node RES.bb(Stage)'s elevation, less the stage's EmbedmentDepth
            ' when the initial FS_Cantilever is at least 1.0.
            If Stages(Stage).FS_Cantilever >= 1.0 Then
                ToeElevation = Solver.RES.EL(Solver.RES.bb(Stage)) - Stages(Stage).EmbedmentDepth
            Else
                ToeElevation = Solver.RES.EL(Solver.RES.bb(Stage))
            End If
            LengthIncrement = BinaryResources.GetDouble(17)
            MinStabilityFS = BinaryResources.GetDouble(83)
            ' For unit systems above 1, the length grid uses GetDouble(1) instead of
            ' GetDouble(17).
            If WA.ProjectInfo.UnitSystem > 1 Then
                LengthIncrement = BinaryResources.GetDouble(1)
            End If
            ' FS_Cantilever is overwritten with 1.0, so the search runs only when
            ' Toe_FS_Cantilever exceeds 1.0. A target of exactly 1.0 skips it and returns False.
            Stages(Stage).FS_Cantilever = 1.0

            If Stages(Stage).FS_Cantilever < ToeDesign.Toe_FS_Cantilever Then
                ' The Do has no condition; every Continue Do comes back here and increments
                ' Iteration, so MaxIterations also bounds the axial and stability retries.
                Do
                    Iteration += 1.0
                    If Iteration > MaxIterations Then Exit Do

                    ' The toe drops by ToeStep and the length below RES.Top is floored to the
                    ' grid. With Top 100, toe 80, step 0.5 and grid 0.5, L becomes 20.5 and the
                    ' toe 79.5. Int floors positive values, so snapping can only shorten L.
                    ToeElevation = Math.Round(ToeElevation - ToeStep, 2)
                    Solver.RES.L = Math.Round(Solver.RES.Top - ToeElevation, 3)
                    Solver.RES.L = Math.Round(Int(Solver.RES.L / LengthIncrement) * LengthIncrement, 3)
                    ToeElevation = Solver.RES.Top - Solver.RES.L
                    Stages(Stage).WallBottomActive = ToeElevation
                    ' Written as Not (>=), so a NaN toe elevation also ends the search, because
                    ' any comparison with NaN is false.
                    If Not (ToeElevation >= ProjectInfo.Bottom + MinDepth) Then Exit Do

                    Try
                        ' If the elevation rebuild throws, the search ends and returns False.
                        WallDesign.SetUpWallElevationsNew(WA.Supports2, WA.Walls(WallCode), B, WA, WallCode, True, XmlDeepEX)
                    Catch ex As Exception
                        Exit Do
                    End Try

                    ' Solver arrays, groundwater levels, water pressures and vertical stresses,
                    ' spring strengths and spring states are rebuilt in this order for the new
                    ' length before CalculateStage. Exceptions from the groundwater step are
                    ' ignored.
                    WallDesign.RedimensionWallParameters(Solver, Stages.Count - 1, WA, False, -1, WallCode, WA.Walls(WallCode).MyWall, XmlDeepEX)
                    Try
                        FlowBoundaryHelpers.Set_GroundWaterEL(WA.Walls(0).GroundWater, 1, WA.GetNumberOfStages(), WA, 0)
                    Catch ex As Exception
                    End Try

                    MseCalculator.CalculateLEM_WaterPressuresAndVerticalStresses(Stage, Solver, WA, Stages(Stage), GroundWater, B, ErrorsOut, Temp_Ss,
                                                                                 UseCustomLineMode, WallCode, ProjectInfo, WA.Walls(WallCode).MyWall,
                                                                                 Logger, XmlDeepEX)
                    SetUp_SoilSpringStrengths(B, Solver, Stages, GroundWater, ErrorsOut, Temp_Ss, WA, True, WallCode, UseCustomLineMode, True,
                                              WA.Walls(WallCode).MyWall, Logger, XmlDeepEX.Borings, XmlDeepEX.Sleeves, XmlDeepEX.SptRecords,
                                              XmlDeepEX.CptRecords, XmlDeepEX)
                    SetUp_SoilSprings_AtRest(0, Solver)
                    Reset_SoilSprings(0, Solver)

                    ' UnitConversions.ProjectName is rebuilt each pass as a caption from decoded
                    ' pieces, the stage, Iteration minus 1, the current length, FS_Cantilever and
                    ' Iteration.
                    UnitConversions.ProjectName = TextDecoder.Decode("", 58162) & CStr(Stage) & TextDecoder.Decode("", 63039)
                    UnitConversions.ProjectName = UnitConversions.ProjectName & TextDecoder.Decode("", 58225) & CStr(Iteration - 1.0) &
                                                  TextDecoder.Decode("", 61683) & CStr(Math.Round(Solver.RES.Top - Solver.RES.L, 3)) &
                                                  TextDecoder.Decode("", 57669) & CStr(Math.Round(Stages(Stage).FS_Cantilever, 3)) &
                                                  TextDecoder.Decode("", 63039)
                    UnitConversions.ProjectName = UnitConversions.ProjectName & TextDecoder.Decode("", 63217) & CStr(Iteration)

                    ' ProgressPercent is restored after CalculateStage, so each pass starts from
                    ' the caller's value.
                    SavedProgress = ProgressPercent
                    MseCalculator.CalculateStage(Stage, Solver, Stages(Stage), WA.Supports2, WA.Walls(WallCode).Stages(Stage).WaterData, B, ProjectInfo,
                                                 WallCode, ErrorsOut, Temp_Ss, WA, Double_Tb, EffectiveOverburdenStep, eft, NotesForm, pb,
                                                 ProgressPercent, UseCustomLineMode, MainForm, False, WA.FootingCount, WA.Walls(WallCode).MyWall,
                                                 WA.GetWallSection(WallCode, XmlDeepEX), Logger, XmlDeepEX)
                    ProgressPercent = SavedProgress

                    ' With CheckAxialCapacity set, axial forces and capacity are rechecked with
                    ' PileSettingsList(0). A ValuesBq above 1.0 lowers the toe again without
                    ' testing FS_Cantilever.
                    If Stages(Stage).CheckAxialCapacity Then
                        Solver.SetMaxMinAxialForces(Stage)
                        PileAnalysis.PileSettingsList(0).WallAxialGeotechCapacityCalcs(Stage, WA, WallCode, Stages(Stage).DR_Side,
                                                                                      PileAnalysis.PileSettingsList(0), B, ErrorsOut,
                                                                                      PileAnalysis.PileSettingsList(0).UseBonds, Logger, XmlDeepEX)
                        If Solver.ValuesBq(Stage) > 1.0 Then Continue Do
                    End If

                    ' A completed stability check below MinStabilityFS also forces another
                    ' lowering.
                    If Stages(Stage).UseStabilityCheck AndAlso Stages(Stage).StabilityCheckDone AndAlso Stages(Stage).StabilityFS < MinStabilityFS Then Continue Do

                    ' Only here does the search succeed: the return becomes True and the solver's
                    ' L is copied onto the wall.
                    If Stages(Stage).FS_Cantilever >= ToeDesign.Toe_FS_Cantilever Then
                        Success = True
                        WA.Walls(WallCode).MyWall.L = Solver.RES.L
                        Exit Do
                    End If
                Loop
            End If
            Return Success
        End Function

        Public Function StageCriticalToeFS(ByRef WA As SummaryTableBuilder.DesignSection, ByRef WallCode As Integer) As Integer
            ' Uses WallCode to pick the wall whose stage list is scanned.
            Return StageCriticalToeFS(WA.Walls(WallCode).Stages)
        End Function

        ''' <summary>
        ''' Zero-based scan for the smallest FS_Cantilever; ties go to the later stage because of
        ''' &lt;=. For values 1.5, 1.2, 1.2 the result is 2, and an empty list returns 0.
        ''' </summary>
        Public Function StageCriticalToeFS(ByRef S As List(Of StageListHelpers.StageSettings)) As Integer
            Dim FSL As Double = 99999999
            Dim CurrentStage As Integer = 0
            For Stage = 0 To S.Count - 1
                If S(Stage).FS_Cantilever <= FSL Then
                    CurrentStage = Stage
                    FSL = S(Stage).FS_Cantilever
                End If
            Next
            Return CurrentStage
        End Function
    End Class

    ''' <summary>Kinds of support elements</summary>
    Private Enum enumSupportElementType
        ''' <summary>
        ''' The only member; element Type is compared with it to route elements to pile analysis.
        ''' </summary>
        Pile = 0
    End Enum
    ''' <summary>Pile install methods that pick a pile analysis profile</summary>
    Private Enum enumPile_Design_Cases
        ''' <summary>
        ''' Direct_Cast_In_Place is mapped to Direct_Drive_Open_End before a pile analysis profile
        ''' is looked up.
        ''' </summary>
        Direct_Cast_In_Place = 0
        Direct_Drive_Open_End = 1
    End Enum
    ''' <summary>Earth pressure state of a pile analysis profile</summary>
    Private Enum GROUNDWATER_ANALYSIS_TYPE
        ''' <summary>
        ''' Assigned as the lateral analysis type of every pile profile in both pile analysis
        ''' overloads.
        ''' </summary>
        AT_REST = 0
    End Enum
End Module
