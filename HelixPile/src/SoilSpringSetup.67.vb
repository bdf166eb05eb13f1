' Copies recommended factors of safety from a soil code case into a factor set, and applies the
' horizontal surcharge loads of one stage to a wall. SetMinToeFSrequirements builds a new toe
' factor set and calls SetMinBasalFSrequirements to fill the basal fields of that same object.
' PlaceHorizontallyLoadingSurchargesOnlyOnWall first resets the surcharges on SurchargeLines for
' IslIndexMain. It then runs, in a fixed order, line loads, strip loads, wall surcharges, footing
' stresses and vertical impact stresses. Each step is gated by flags or counts compared with
' BinaryResources.GetInt values, and each sits in its own Try with an empty Catch, so an exception
' ends only that step and the later steps still run.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Writes only the four basal factors and leaves every other field of the set as it was.
    ''' Because the parameter is ByRef, the writes reach the caller's variable whether
    ''' FactorSetBasic is a class or a structure.
    ''' </summary>
    Sub SetMinBasalFSrequirements(ByRef SlipSurfaceInputParameters As SoilCodeDefaults.FactorSetBasic,
                             ByRef SoilCodeCase As SoilCodeDefaults.SoilCodeCase)

        SlipSurfaceInputParameters.FS_Basal = SoilCodeCase.FSrecommend.FS_Basal
        SlipSurfaceInputParameters.FS_Basal_Circular = SoilCodeCase.FSrecommend.FS_Basal_Circular
        SlipSurfaceInputParameters.FS_Basal_Prandtl = SoilCodeCase.FSrecommend.FS_Basal_Prandtl
        SlipSurfaceInputParameters.FS_Basal_PrandtlCN = SoilCodeCase.FSrecommend.FS_Basal_PrandtlCN
    End Sub

    ''' <summary>
    ''' Each call returns a fresh set. When HasFSrecommendations is not True, no recommended value
    ''' is copied, and the set keeps whatever its New constructor gives. IsACantiElement only
    ''' changes which source fields feed FS_toe_Length and FS_toe_Rotation.
    ''' </summary>
    Function SetMinToeFSrequirements(ByRef SoilCodeCase As SoilCodeDefaults.SoilCodeCase, IsACantiElement As Boolean) As SoilCodeDefaults.FactorSetBasic
        Dim SlipSurfaceInputParameters As New SoilCodeDefaults.FactorSetBasic

        If SoilCodeCase.HasFSrecommendations = True Then
            SlipSurfaceInputParameters.FS_toe = SoilCodeCase.FSrecommend.FS_toe
            ' The basal fields do not overlap the toe fields, so calling this between the toe
            ' assignments puts all factors in one object without overwriting any of them.
            SetMinBasalFSrequirements(SlipSurfaceInputParameters, SoilCodeCase)
            SlipSurfaceInputParameters.FS_toe_Circular = SoilCodeCase.FSrecommend.FS_toe_Circular
            SlipSurfaceInputParameters.FS_HYD = SoilCodeCase.FSrecommend.FS_HYD
            SlipSurfaceInputParameters.FS_toe_Passive = SoilCodeCase.FSrecommend.FS_toe_Passive
            ' Cantilever elements take the toe length from FS_toe_Cantilever_Copy and the rotation from
            ' FS_toe_Cantilever instead of the general length and rotation factors.
            If IsACantiElement = True Then
                SlipSurfaceInputParameters.FS_toe_Length = SoilCodeCase.FSrecommend.FS_toe_Cantilever_Copy
                SlipSurfaceInputParameters.FS_toe_Rotation = SoilCodeCase.FSrecommend.FS_toe_Cantilever
            Else
                SlipSurfaceInputParameters.FS_toe_Length = SoilCodeCase.FSrecommend.FS_toe_Length
                SlipSurfaceInputParameters.FS_toe_Rotation = SoilCodeCase.FSrecommend.FS_toe_Rotation
            End If
        End If

        Return SlipSurfaceInputParameters
    End Function

    ''' <summary>
    ''' Nothing is returned; all results land in SurchargeLines and the other objects handed on to
    ''' the calculators below.
    ''' </summary>
    Sub PlaceHorizontallyLoadingSurchargesOnlyOnWall(IslIndexMain As Integer,
                                                     ByRef SurchargeLines As WallAnalysis.WallSolver,
                                                     ByRef SoilModel As StageListHelpers.StageSettings,
                                                     ByRef BoringData As BoringHelpers.Boring,
                                                     ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2,
                                                     ByRef FlowOptions As FlowBoundaryHelpers.AnalysisOptions,
                                                     IncludeWallSurcharges As Boolean, ByRef IsWaterAddedInEs As Boolean,
                                                     UseSoilModelAndStrip As Boolean,
                                                     hp_step As Integer,
                                                     ByRef N3 As Integer, ByRef hp As List(Of EarthPressure.SoilLayer2),
                                                     ByRef ForceModel As SummaryTableBuilder.DesignSection,
                                                     ObjectFoundationModel As SoilCodeDefaults.SoilCodeSet,
                                                     ByRef HasWater As Boolean,
                                                     ByRef ActiveSurchargeLevel As Double,
                                                     ShowInfo As Boolean,
                                                     ByRef LamdaPhase As String, ByRef SeperationPhase As Integer,
                                                     ISactiveSurchargeLevelChanged As Boolean,
                                                     ByRef IsSeparateWaterCalculationPhase As Boolean,
                                                     UseThread As Boolean,
                                                     ByRef HasSurchargeArea As Boolean, ByRef Cancel As Boolean,
                                                     ByRef IsHorizontalStructure As Boolean, ByRef NoSurchargeCalculation As Boolean,
                                                     ByRef StatusText As String,
                                                     ByRef CraneModel As FormulaFormatting.FractionBuilder,
                                                     ByRef HasCrane As Boolean, ByRef ReadCSV As Boolean,
                                                     ByRef UniqueIDs As Integer,
                                                     ByRef WallModel As WallAnalysis.RetainingWall,
                                                     ByRef WallData As WallDesign.Wall,
                                                     ByRef Log As FileUtilities.LogFile,
                                                     ByRef CalculationStructures As CountryLookup.ProjectModel,
                                                     ByRef ExtraOptionA As Boolean, ByRef ExtraOptionB As Boolean)
        Dim UniqueID As Integer
        Dim IsLoadCommandLineAlone As Boolean = CBool(BinaryResources.GetInt(1))
        Dim IsLoadStripAlone As Boolean = CBool(BinaryResources.GetInt(0))
        ' The line-load flag is replaced by the GetInt(0) value only when the count of line loads
        ' exceeds GetInt(1).
        If ForceModel.LineLoads.Count > BinaryResources.GetInt(1) Then
            IsLoadCommandLineAlone = CBool(BinaryResources.GetInt(0))
        End If
        Try
            UniqueID = ForceModel.Surcharges.Count - BinaryResources.GetInt(0)
        Catch ex As Exception
        End Try
        ' The strip flag is switched to the GetInt(1) value when the surcharge count, less
        ' GetInt(0), falls below GetInt(1).
        If UniqueID < BinaryResources.GetInt(1) Then
            IsLoadStripAlone = CBool(BinaryResources.GetInt(1))
        End If

        Try
            ' This runs before every calculator below, so all of them start from the state it
            ' leaves on SurchargeLines for IslIndexMain, even if the reset itself throws.
            Call Reset_Surcharges(IslIndexMain, SurchargeLines)
        Catch ex As Exception
        End Try

        Try
            If IsLoadCommandLineAlone Then
                Call Calculate_LineSurchargesOnlyHorizontal(IslIndexMain, SurchargeLines,
                                                                SoilModel, N3, ForceModel, ObjectFoundationModel, SeperationPhase, LamdaPhase,
                                                                hp_step, HasWater, ActiveSurchargeLevel,
                                                                SoilModel.UseElasticityRigidityEquations, CraneModel,
                                                                UniqueIDs, BoringData, hp, WallModel, WallData, Log,
                                                                CalculationStructures)
            End If
        Catch ex As Exception
        End Try
        Try
            ' VB's And evaluates both sides. The strip step needs IsLoadStripAlone to be True and
            ' IsHorizontalStructure, mapped to 1 or 0, to equal GetInt(1).
            If IsLoadStripAlone And If(IsHorizontalStructure, 1, 0) = BinaryResources.GetInt(1) Then
                Call Calculate_StripSurchargesOnlyHorizontal(IslIndexMain, SurchargeLines, SoilModel, N3,
                                                             ForceModel, ObjectFoundationModel, SeperationPhase, LamdaPhase,
                                                             hp_step, HasWater, ActiveSurchargeLevel, ISactiveSurchargeLevelChanged, IsSeparateWaterCalculationPhase,
                                                             SoilModel.UseElasticityRigidityEquations, CBool(BinaryResources.GetInt(0)),
                                                             CraneModel, UniqueIDs, BoringData, hp, WallModel, Log, CalculationStructures)
            End If
        Catch ex As Exception
        End Try

        If IncludeWallSurcharges Then

            Try
                If If(IsLoadCommandLineAlone, 1, 0) = BinaryResources.GetInt(1) And If(IsLoadStripAlone, 1, 0) = BinaryResources.GetInt(1) Then
                    ' GoTo leaves both the Try and the If and resumes at the label, so neither the
                    ' wall-surcharge call nor the Catch runs.
                    GoTo skipWallLoading
                End If
                Call Calculate_WallSurcharges(IslIndexMain, SurchargeLines, SoilModel, N3, ForceModel, ObjectFoundationModel, SeperationPhase, LamdaPhase,
                                              hp_step, HasWater, ActiveSurchargeLevel,
                                              CBool(BinaryResources.GetInt(0)), CraneModel, Log)
            Catch ex As Exception
            End Try
        End If
skipWallLoading:

        Try
            ' Footing stresses are added only when the project holds more footings than GetInt(1).
            ' Both the Footings list and the whole CalculationStructures object are passed in.
            If CalculationStructures.Footings.Count > BinaryResources.GetInt(1) Then
                Call FootingPileAnalysis.PileGroupLoadCalculator.Calculate_FootingStressesOnWall(CalculationStructures.Footings,
                                                     SurchargeLines, SoilModel, IslIndexMain,
                                                     ForceModel, ObjectFoundationModel, SeperationPhase,
                                                     LamdaPhase, hp_step, HasWater, ActiveSurchargeLevel,
                                                     N3, hp, WallModel, CBool(BinaryResources.GetInt(0)), Log, CalculationStructures,
                                                     CBool(BinaryResources.GetInt(0)))
            End If
        Catch ex As Exception
        End Try
        Try
            ' Vertical impact stresses depend on ForceModel.GetNumberOfWalls exceeding GetInt(1).
            ' This call passes ForceModel.PileCount and a flag built from GetInt(1), where the
            ' earlier calculators pass flags built from GetInt(0).
            If ForceModel.GetNumberOfWalls > BinaryResources.GetInt(1) Then
                Call MseCalculator.CalculateVerticalImpactStresses(SurchargeLines, SoilModel, IslIndexMain, ForceModel, ObjectFoundationModel,
                                                         SeperationPhase, LamdaPhase, hp_step, HasWater, ActiveSurchargeLevel,
                                                         N3, hp, WallModel, BoringData, ForceModel.PileCount, CBool(BinaryResources.GetInt(1)),
                                                         Log, CalculationStructures)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Module
