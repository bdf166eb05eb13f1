Partial Module SoilSpringSetup

    ''' <summary>
    ''' Toe embedment of a supported wall: as Optimize_ToeEmbedment_NoSupports does for a cantilever, the
    ''' wall bottom is lowered by the redesign step (Toe_DL) and the critical stage analysed again, with
    ''' its supports, until its toe factor of safety (ToeRotationFS) reaches the redesign's Toe_FS.
    ''' Returns what the cantilever routine returns: the initial value while the target is not reached.
    ''' </summary>
    Public Function Optimize_ToeEmbedment_withSupports(ByRef StageCritical As Integer, ByRef Solver As WallAnalysis.WallSolver, ByRef Stages As List(Of StageListHelpers.StageSettings),
                                                       ByRef GroundWater As FlowBoundaryHelpers.FlowSettings, ByRef CurrentBoring As BoringHelpers.Boring, ByRef Supports As List(Of SoilReinforcement.Support),
                                                       ByRef RedesignData As RedesignHelpers.RedesignSettings, ByVal Info As ProjectInfoHelper.ProjectInfo2, ByVal WallIndex As Integer,
                                                       ByRef BoringFootings As List(Of EarthPressure.SoilLayer2), ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef Design As SummaryTableBuilder.DesignSection,
                                                       ByRef txtProgress As TextBox, ByVal ProgressValue As Integer, ByVal counter As Integer, ByRef txtCounter As TextBox, ByRef progressBar As ProgressBar,
                                                       ByRef ofp As Integer, ByRef bUseCustomLineMode As Boolean, ByRef MyGxlForm As HelixPile.FormMainNew, ByRef MSG As FileUtilities.LogFile,
                                                       ByRef Project As CountryLookup.ProjectModel) As Boolean
        Dim Result As Boolean = BinaryResources.GetInt(1) <> 0
        Dim MaxSteps As Integer = BinaryResources.GetInt(45)
        Dim ToeEmbedTest As Double = BinaryResources.GetDouble(60)
        If Info.UnitSystem >= BinaryResources.GetInt(3) Then ToeEmbedTest = BinaryResources.GetDouble(9)
        Dim SearchIncrement As Double = BinaryResources.GetDouble(17)
        If Design.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then SearchIncrement = BinaryResources.GetDouble(1)
        Dim Stage As StageListHelpers.StageSettings = Stages(StageCritical)
        Dim nStep As Integer
        Dim ofpSaved As Integer

        Do While Stage.ToeRotationFS < RedesignData.Toe_FS
            nStep += 1
            If nStep > MaxSteps Then Exit Do
            Dim NewLength As Double = Math.Round(Solver.RES.L + RedesignData.Toe_DL, BinaryResources.GetInt(2))
            Solver.RES.L = Math.Round(Int(NewLength / SearchIncrement) * SearchIncrement, BinaryResources.GetInt(2))
            Stage.WallBottomActive = Solver.RES.Top - Solver.RES.L
            If Stage.WallBottomActive < Info.Bottom + ToeEmbedTest Then Exit Do
            Try
                WallDesign.SetUpWallElevationsNew(Supports, Design.Walls(WallIndex), CurrentBoring, Design, WallIndex, BinaryResources.GetInt(0) <> 0, Project)
            Catch ex As Exception
                Exit Do
            End Try
            WallDesign.RedimensionWallParameters(Solver, Stages.Count - BinaryResources.GetInt(0), Design, BinaryResources.GetInt(1) <> 0, -1, WallIndex, Design.Walls(WallIndex).MyWall, Project)
            MseCalculator.CalculateLEM_WaterPressuresAndVerticalStresses(StageCritical, Solver, Design, Stage, GroundWater, CurrentBoring, BoringFootings, CodeSet, bUseCustomLineMode, WallIndex, Info, Design.Walls(WallIndex).MyWall, MSG, Project)
            MseCalculator.SetUp_SoilSpringStrengths(CurrentBoring, Solver, Stages, GroundWater, BoringFootings, CodeSet, Design, BinaryResources.GetInt(0) <> 0, WallIndex, bUseCustomLineMode, BinaryResources.GetInt(0) <> 0, MSG, Project.Borings, Project.Sleeves, Project.SptRecords, Project.CptRecords, Project)
            SetUp_SoilSprings_AtRest(BinaryResources.GetInt(1), Solver)
            Reset_SoilSprings(BinaryResources.GetInt(1), Solver)
            ofpSaved = ofp
            MseCalculator.CalculateStage(StageCritical, Solver, Stage, Supports, Design.Walls(WallIndex).Stages(StageCritical).WaterData, CurrentBoring, Info, WallIndex, BoringFootings, CodeSet, Design, txtProgress, ProgressValue, counter, txtCounter, progressBar, ofp, bUseCustomLineMode, MyGxlForm, BinaryResources.GetInt(1) <> 0, Design.FootingCount, Design.Walls(WallIndex).MyWall, Design.GetWallSection(WallIndex, Project), MSG, Project)
            ofp = ofpSaved
        Loop

        If Stage.ToeRotationFS >= RedesignData.Toe_FS Then
            Result = BinaryResources.GetInt(0) <> 0
            Design.Walls(WallIndex).MyWall.L = Solver.RES.L
        End If
        Return Result
    End Function

End Module
