Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator





        ''' <summary>
        ''' Runs the lateral and axial interaction factors, the optional pile-raft response and the
        ''' per-pile analyses for all stages of footing F. It exits early when the footing has no
        ''' piles.
        ''' </summary>
        Public Sub RunPrerequisitesForFEM(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef DSindex As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef OptUsePileProfileSettings As Boolean, ByRef HAsingle As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef P3 As CountryLookup.ProjectModel)

            'basic dimensions
            Dim nstages As Integer = DS.GetNumberOfStages()
            Dim NB As Integer = DS.GetNumberOfStages()

            'initial checks
            If F.Piles.Count - 1 < 0 Then Exit Sub

            '-------------------------------------------------
            ' /SECTION  1
            ' / PYRED  PERFORM and apply to Footing
            '-------------------------------------------------


            Dim PHIp As Double = 0.1 'PILE-GROUND strength reduction factor

            Dim PHI_g As Double = 0.25          'GROUND strength reduction factor 
            Dim PHI_ULTg As Double = 0.67       'ULTIMATE strength reduction factor 
            Dim DY2DX As Double = 6.0           'terminates geoppl distr. at this factor*d 

            ' These arrays are sized to hold one entry per pile and indexed like F.Piles. The
            ' interaction factors must be filled before the per-pile Analyze calls, which read
            ' PX(i).Pred and the matching entries.
            Dim PX(F.Piles.Count - 1) As LoadAnalysis.LoadSeries 'A x factor to apply to each pile Tributary width
            Dim PY(F.Piles.Count - 1) As LoadAnalysis.LoadSeries 'A y factor to apply to each pile Tributary width
            Dim PY_geoppl(F.Piles.Count - 1) As LoadAnalysis.LoadSeries 'A y factor to apply to each pile Tributary width for symmetric capacity curves (geoppl)


            Call Me.CalculatePXPYlateralInteractionFactors(F, PY, PY_geoppl, PX, nstages, DY2DX, PHIp, PHI_g, PHI_ULTg, DS)

            Dim PZ_EXCLUSIONZONE(F.Piles.Count - 1) As LoadAnalysis.LoadSeries 'A axial z factor to apply to each pile Tributary Area
            Dim PZ(F.Piles.Count - 1) As LoadAnalysis.LoadSeries 'A axial z factor to apply to each pile Tributary Area

            Call Me.CalculatePZaxialInteractiorFactors(F, PZ_EXCLUSIONZONE, PZ, nstages, DS, MySoils)


            '-------------------------------------------------
            ' /SECTION  2  Perform settlement analysis to get UdzFEM mobilized load (FEM analysis)
            '-------------------------------------------------


            Dim IncrementSize As Double = 0.2
            Dim DepthMax As Double = 2.0

            Dim SettSensitivity As New FootingSettlementCalculator(DepthMax)

            'get pile mobilization response curve from S.A data
            Dim Fpq As MOD_HelicalPileResults.PYresponse
            Dim UQ As Double

            Dim H As Integer = 0
            Dim KH_KP As Boolean = True
            Dim s1 As Integer = 0

            ' Fpq is only assigned for a pile raft. If SetPQresponse throws, the exception is
            ' swallowed and Fpq keeps whatever value it had before.
            If F.TreatAsPileRaft Then

                Try

                    ' The response is evaluated once, at the footing position F.x, F.y, and serves
                    ' the whole footing.
                    Fpq = SettSensitivity.SetPQresponse(F, 0, F.CenterX, F.CenterY, MySoils, UQ, IncrementSize, DS, KH_KP, s1, H, 20)

                    'make sure the response curve carries load
                    Dim AnyNonZero As Boolean = False
                    For ip As Integer = 0 To Fpq.P.GetUpperBound(0)
                        If Fpq.P(ip) <> 0 Then AnyNonZero = True
                    Next

                    ' When every load value is zero, or the curve has no points, it is replaced by
                    ' a three-point curve where only the last point carries load: P = {0, 0,
                    ' 0.0001}, y = {0, 0, 1}. ReDim without Preserve clears the old values, so the
                    ' first two points start at zero.
                    If Not AnyNonZero Then
                        ReDim Fpq.P(2)
                        ReDim Fpq.y(2)
                        Fpq.P(2) = 0.0001
                        Fpq.y(2) = 1
                    End If

                Catch ex As Exception

                End Try

            End If

            '-------------------------------------------------
            ' /SECTION 3 Create analyssi filess for every unique pile
            '-------------------------------------------------

            'cycle all P versus Y states
            Dim H2 As New List(Of Helical_Analysis_Settings)
            Dim TLG2 As New List(Of SummaryTableBuilder.LoadCalculator)
            Dim LG As New List(Of Loads.LoadGroup)
            Dim OP As New List(Of Helical_Pile)

            ' LG, TLG2, H2 and OP are filled in the same order as F.Piles. Later loops look them
            ' up by pile index, so their order must stay in step with F.Piles.
            For i As Integer = 0 To F.Piles.Count - 1

                F.Piles(i).Element.MyRes.MyTipPlate.RedimStages(NB)

                Dim f2PRO As PileAnalysisProfile

                If OptUsePileProfileSettings = True Then

                    'changes from pile to pile
                    f2PRO = PileAnalysisProfile.ReturnApplicableAnalysisProfile(F.Piles(i).Element.MyPile.PileInstallMethod, MOD_PIleAnalysisProfile.PileAnalysisProfiles)

                End If

                ' Or evaluates both sides. f2PRO is still Nothing when profiles are off, so either
                ' condition falls back to a new profile built from stage 0 settings.
                If OptUsePileProfileSettings = False Or f2PRO Is Nothing Then

                    f2PRO = New PileAnalysisProfile(DS.ProjectInfo)
                    f2PRO.H = New Helical_Analysis_Settings(DS.ProjectInfo)
                    f2PRO.PileInstallMethods.Add(F.Piles(i).Element.MyPile.PileInstallMethod)

                    ' Only stage 0 settings seed the fallback profile. The per-stage settings
                    ' passed to Analyze come from SetPileGroupHelicalAssumptionsListForFTpile.
                    DS.Stages(0).GeneralInfo.CopyTo(f2PRO.H)

                End If

                f2PRO.H.LateralAssume.AnalysisType = 0      'user defined group

                f2PRO.H.LateralAssume.HeadIsFixedForRotation = F.PilesAreFixed

                f2PRO.H.LateralAssume.SetDefaultDX(DS.ProjectInfo)

                f2PRO.H.PerformSettlementAnalysis = True

                'create load group to be placed on the pile == load group from Fp time series analysis
                LG.Add(New Loads.LoadGroup)
                LG(i).AddLoad(nstages)
                LG(i).CalculateAllLoadsAllStages(DS)

                'trapped args
                TLG2.Add(New SummaryTableBuilder.LoadCalculator)

                'create helical pile graph object
                Dim p12 As New Helical_Pile

                'copy INPUT DATA - use the graph as input with updated lateral supports
                F.Piles(i).Element.MyPile.CopySupport(F.Piles(i).Element.MyPile, p12, True, True)

                'ASSUME Z of each L[i] to be equal to F.z
                For k1 As Integer = 0 To p12.Li.Count - 1
                    p12.Z = F.BaseElevation
                Next

                OP.Add(p12)

                H2.Add(f2PRO.H)

                'ASSUME YES TO INIT  === prob not required - but can't initiate H False otherwise the model is not converging
                F.Piles(i).Element.MyPile.Redim_InputDataNstages(nstages, True)

            Next

            ' EnableLateralPileAnalysis stays False only while the per-pile Analyze calls below
            ' run, and it is set back to True after the loop.
            Dim PAC As New PileAnalysisCalculator

            'DISABLE PYred 
            EnableLateralPileAnalysis = False

            'make sure we disable checks at the piles because the footing has checks instead
            If F.Piles.Count > 1 Then
                For j2 As Integer = 0 To F.Piles.Count - 1
                    F.Piles(j2).Element.MyPile.IsNotRedundant = True
                Next
            End If

            For i2 As Integer = 0 To F.Piles.Count - 1

                Dim nres = F.Piles(i2).Element.nPlates

                F.Piles(i2).Element.MyRes.Redim_ResultsNstages(nstages, False, nres)
                ' Stage indexes run from 0 to nstages inclusive, so every per-stage array needs
                ' nstages + 1 slots. H22 from SetPileGroupHelicalAssumptionsListForFTpile is built
                ' over the same range, so H22(i3) below is always in range.
                For i3 As Integer = 0 To nstages
                    F.Piles(i2).Element.MyRes.IsActive(i3) = F.IsActive(i3)
                Next

                Dim xplace As Double = F.Piles(i2).Element.X
                ' The boring is taken at the pile's x position with y fixed at 0.
                Dim Boring1 As BoringHelpers.Boring = DS.BoringAtX(xplace, 0, MySoils)

                Dim H22 As List(Of Helical_Analysis_Settings) = SetPileGroupHelicalAssumptionsListForFTpile(F.Piles(i2), F, DS, OptUsePileProfileSettings)

                PAC.Analyze(P3, MySoils, DS, DSindex, F.Piles(i2).Element.MyPile, H22, F.Piles(i2).Element.MyRes, Boring1, LG(i2), TLG2(i2), True, PX(i2).Pred, PY(i2).Pred, PY_geoppl(i2).Pred, PZ(i2).Pred, PZ_EXCLUSIONZONE(i2).Pred)

                'make sure we zero out the DX for the stresses - accumulated from piles that are treated as superstructure on springs
                F.Piles(i2).Element.MyRes.LateralCritical_COMB.DX = 0.0
                F.Piles(i2).Element.MyRes.LateralCritical_COMB.M = 0.0
                F.Piles(i2).Element.MyRes.LateralCritical_COMB.Fx = 0.0

                ' Preserve keeps any stage results already held while extending the array to
                ' nstages + 1 entries.
                ReDim Preserve F.Piles(i2).Element.MyRes.LateralPY(nstages)
                For i3 As Integer = 0 To nstages
                    F.Piles(i2).Element.MyRes.Redim_LateralStageResults(F.Piles(i2).Element.MyRes.LateralPY(i3), H22(i3))

                    F.Piles(i2).Element.MyRes.Redim_LateralStageResults(F.Piles(i2).Element.MyRes.LateralPY_YY(i3), H22(i3))
                Next

            Next
            'reenable PYRED
            EnableLateralPileAnalysis = True

        End Sub


        ''' <summary>
        ''' Repeats the prerequisites for one stage stg and then builds the group model for that
        ''' stage. The interaction factors and per-pile analyses are recomputed on every call, but
        ''' storage is allocated only when stg is 0.
        ''' </summary>
        Public Sub CreateModelLORNETIA(ByRef filename As String, ByRef stg As Integer, ByRef bentid As NodeLORNETIA, ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection,
                                 ByRef DSindex As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef OptUsePileProfileSettings As Boolean,
                                 ByRef foundationid As Integer,
                                 ByRef NodeIndex As Integer, ByRef ElementIndex As Integer, ByRef sectionIndex As Integer, ByRef materialIndex As Integer, ByRef P3 As CountryLookup.ProjectModel)


            'basic dimensions
            Dim nstages As Integer = DS.GetNumberOfStages()
            Dim NB As Integer = DS.GetNumberOfStages()

            'initial checks
            If F.Piles.Count - 1 < 0 Then Exit Sub

            '-------------------------------------------------
            ' /SECTION  1
            ' / PYRED  PERFORM and apply to Footing
            '-------------------------------------------------

            Dim PHIp As Double = 0.1            'PILE-GROUND strength reduction factor

            Dim PHI_g As Double = 0.25          'GROUND strength reduction factor 
            Dim PHI_ULTg As Double = 0.67       'ULTIMATE strength reduction factor 
            Dim DY2DX As Double = 6.0           'terminates geoppl distr. at this factor*d 

            Dim PX(F.Piles.Count - 1) As LoadAnalysis.LoadSeries 'A x factor to apply to each pile Tributary width
            Dim PY(F.Piles.Count - 1) As LoadAnalysis.LoadSeries 'A y factor to apply to each pile Tributary width
            Dim PY_geoppl(F.Piles.Count - 1) As LoadAnalysis.LoadSeries 'A y factor to apply to each pile Tributary width for symmetric capacity curves (geoppl)

            Call Me.CalculatePXPYlateralInteractionFactors(F, PY, PY_geoppl, PX, nstages, DY2DX, PHIp, PHI_g, PHI_ULTg, DS)

            'get AXIAL interaction results 
            Dim PZ_EXCLUSIONZONE(F.Piles.Count - 1) As LoadAnalysis.LoadSeries 'A axial z factor to apply to each pile Tributary Area
            Dim PZ(F.Piles.Count - 1) As LoadAnalysis.LoadSeries 'A axial z factor to apply to each pile Tributary Area
            Call Me.CalculatePZaxialInteractiorFactors(F, PZ_EXCLUSIONZONE, PZ, nstages, DS, MySoils)


            '-------------------------------------------------
            ' /SECTION  2  Perform settlement analysis to get UdzFEM mobilized load (FEM analysis)
            '-------------------------------------------------

            Dim IncrementSize As Double = 0.2
            Dim DepthMax As Double = 2.0
            Dim SettSensitivity As New FootingSettlementCalculator(DepthMax)


            '---------------------------------------------------------------
            ' PILECAP ANALYSIS 
            '---------------------------------------------------------------

            'get pile mobilization response curve from S.A data
            Dim Fpq As MOD_HelicalPileResults.PYresponse
            Dim UQ As Double

            Dim H As Integer = 0
            Dim KH_KP As Boolean = True
            Dim s1 As Integer = 0

            If F.TreatAsPileRaft Then

                Try

                    Fpq = SettSensitivity.SetPQresponse(F, 0, F.CenterX, F.CenterY, MySoils, UQ, IncrementSize, DS, KH_KP, s1, H, 20)

                    'make sure the response curve carries load
                    Dim AnyNonZero As Boolean = False
                    For ip As Integer = 0 To Fpq.P.GetUpperBound(0)
                        If Fpq.P(ip) <> 0 Then AnyNonZero = True
                    Next

                    If Not AnyNonZero Then
                        ReDim Fpq.P(2)
                        ReDim Fpq.y(2)
                        Fpq.P(2) = 0.0001
                        Fpq.y(2) = 1
                    End If

                Catch ex As Exception
                    Throw
                End Try

            End If

            '-------------------------------------------------
            ' /SECTION 3 Create analyssi filess for every unique pile
            '-------------------------------------------------


            '-----------------------------------------------------------------
            ' CREATE FEM model Pile ANALYSIS - LATERAL COMP - all stages 
            '-----------------------------------------------------------------

            'cycle all P versus Y states
            Dim H2 As New List(Of Helical_Analysis_Settings)
            Dim TLG2 As New List(Of SummaryTableBuilder.LoadCalculator)
            Dim LG As New List(Of Loads.LoadGroup)
            Dim OP As New List(Of Helical_Pile)

            For i As Integer = 0 To F.Piles.Count - 1

                ' Stage storage is resized only on the first stage. Later calls for stg > 0 reuse
                ' the arrays and keep the results already stored for earlier stages.
                If stg = 0 Then F.Piles(i).Element.MyRes.MyTipPlate.RedimStages(NB)

                Dim f2PRO As PileAnalysisProfile

                If OptUsePileProfileSettings = True Then

                    'changes from pile to pile
                    f2PRO = PileAnalysisProfile.ReturnApplicableAnalysisProfile(F.Piles(i).Element.MyPile.PileInstallMethod, MOD_PIleAnalysisProfile.PileAnalysisProfiles)

                End If

                If OptUsePileProfileSettings = False Or f2PRO Is Nothing Then

                    f2PRO = New PileAnalysisProfile(DS.ProjectInfo)
                    f2PRO.H = New Helical_Analysis_Settings(DS.ProjectInfo)
                    f2PRO.PileInstallMethods.Add(F.Piles(i).Element.MyPile.PileInstallMethod)

                    DS.Stages(0).GeneralInfo.CopyTo(f2PRO.H)

                End If

                f2PRO.H.LateralAssume.AnalysisType = 0      'user defined group

                f2PRO.H.LateralAssume.HeadIsFixedForRotation = F.PilesAreFixed

                f2PRO.H.LateralAssume.SetDefaultDX(DS.ProjectInfo)

                f2PRO.H.PerformSettlementAnalysis = True

                'create load group to be placed on the pile == load group from Fp time series analysis
                LG.Add(New Loads.LoadGroup)
                LG(i).AddLoad(nstages)
                LG(i).CalculateAllLoadsAllStages(DS)

                'trapped args
                TLG2.Add(New SummaryTableBuilder.LoadCalculator)

                'create helical pile graph object
                Dim p12 As New Helical_Pile

                'copy INPUT DATA - use the graph as input with updated lateral supports
                F.Piles(i).Element.MyPile.CopySupport(F.Piles(i).Element.MyPile, p12, True, True)

                'ASSUME Z of each L[i] to be equal to F.z
                For k1 As Integer = 0 To p12.Li.Count - 1
                    p12.Z = F.BaseElevation
                Next

                OP.Add(p12)

                H2.Add(f2PRO.H)

                'ASSUME YES TO INIT  === prob not required - but can't initiate H False otherwise the model is not converging
                If stg = 0 Then F.Piles(i).Element.MyPile.Redim_InputDataNstages(nstages, True)

            Next

            Dim PAC As New PileAnalysisCalculator

            'DISABLE PYred 
            EnableLateralPileAnalysis = False

            For i2 As Integer = 0 To F.Piles.Count - 1

                Dim nres = F.Piles(i2).Element.nPlates

                ' Results are resized only on stage 0. IsActive is still refreshed for every stage
                ' on every call.
                If stg = 0 Then F.Piles(i2).Element.MyRes.Redim_ResultsNstages(nstages, False, nres)
                For i3 As Integer = 0 To nstages
                    F.Piles(i2).Element.MyRes.IsActive(i3) = F.IsActive(i3)
                Next

                Dim xplace As Double = F.Piles(i2).Element.X
                Dim Boring1 As BoringHelpers.Boring = DS.BoringAtX(xplace, 0, MySoils)

                Dim H22 As List(Of Helical_Analysis_Settings) = SetPileGroupHelicalAssumptionsListForFTpile(F.Piles(i2), F, DS, OptUsePileProfileSettings)

                PAC.Analyze(P3, MySoils, DS, DSindex, F.Piles(i2).Element.MyPile, H22, F.Piles(i2).Element.MyRes, Boring1, LG(i2), TLG2(i2), True, PX(i2).Pred, PY(i2).Pred, PY_geoppl(i2).Pred, PZ(i2).Pred, PZ_EXCLUSIONZONE(i2).Pred)

                'make sure we zero out the DX for the stresses - accumulated from piles that are treated as superstructure on springs
                F.Piles(i2).Element.MyRes.LateralCritical_COMB.DX = 0.0
                F.Piles(i2).Element.MyRes.LateralCritical_COMB.M = 0.0
                F.Piles(i2).Element.MyRes.LateralCritical_COMB.Fx = 0.0

                If stg = 0 Then ReDim Preserve F.Piles(i2).Element.MyRes.LateralPY(nstages)
                For i3 As Integer = 0 To nstages
                    If stg = 0 Then F.Piles(i2).Element.MyRes.Redim_LateralStageResults(F.Piles(i2).Element.MyRes.LateralPY(i3), H22(i3))

                    If stg = 0 Then F.Piles(i2).Element.MyRes.Redim_LateralStageResults(F.Piles(i2).Element.MyRes.LateralPY_YY(i3), H22(i3))
                Next

            Next
            'reenable PYRED
            EnableLateralPileAnalysis = True


            '------------------------------------------------------------------
            ' Perform P-Y analsys to get the solution for the pile foundation
            '------------------------------------------------------------------

            'all piles program place mark 1  - Lateral pile analysis - cycle all stages

            If stg = 0 Then F.PileSprings.Clear()
            If stg = 0 Then F.PileSprings.Add(New DeformationPlotHelpers.DeformationPlot)

            ' An inactive stage still runs the per-pile analyses above, but it builds no group
            ' model.
            If F.IsActive(stg) Then

                'DEFINE ANALYSIS settings List(Of Helical_Analysis_Settings)
                Dim H22 As New List(Of Helical_Analysis_Settings)
                H22 = Me.SetPileGroupHelicalAssumptionsListForFTstage(stg, F, DS, OptUsePileProfileSettings)


                '-------------------------------------------------
                ' /SECTION 4 SET PROPER ARGUMENTS AND CREATE MODULES
                '-------------------------------------------------

                Call PAC.PerformPYAnalysisPilegroupLORNETIA(F, filename, stg, bentid, 0, False, DS, F.Piles, H22, LG, TLG2, PX, PZ_EXCLUSIONZONE, PZ, PY, PY_geoppl, Fpq, MySoils, SettSensitivity, IncrementSize, KH_KP, s1, H, foundationid, NodeIndex, ElementIndex, sectionIndex, materialIndex, P3)

            End If

        End Sub

        ''' <summary>
        ''' The combined DX and moments are set before the cap checks. The critical summary reads
        ''' F.CapMeshResults, so it runs after the cap checks.
        ''' </summary>
        Public Sub designFootingLORNETIA(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef OptUsePileProfileSettings As Boolean)

            SetPileCombinedDXallStages(F.Piles)
            SetCombinedMomentsAllStages(F.Piles)
            CalculatePileCapsAndChecksAllStages(F, DS, OptUsePileProfileSettings, True)
            Set3DgraphCapResults(F)
            SummarizeCriticalLateralPileResultsFooting(F)
            SetCriticalSummaryResults(F.RES.Axial, F.PileSprings)

        End Sub
        ''' <summary>
        ''' Appends wave or flood trap loads to each pile's entry, only when the stage uses a wave
        ''' design method or a flood calculation mode. LoadsTrap needs at least one entry per pile,
        ''' in F.Piles order. Because the loads are appended, calling this twice for the same stage
        ''' adds them twice.
        ''' </summary>
        Public Sub SetTrapLoadsForPileWavesGroupAnalysis(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef stg As Integer, ByRef LoadsTrap As List(Of SummaryTableBuilder.LoadCalculator))

            If DS.Stages(stg).WaveSettings.DesignMethod > 0 Or DS.Stages(stg).FloodSettings.CalculationMode > 0 Then

                For i As Integer = 0 To F.Piles.Count - 1

                    Dim T1 As SummaryTableBuilder.LoadCalculator
                    T1 = GenerateWaveTrapLoadForLateralAnalysis(F.Piles(i).Element.MyRes.StressPoints(stg), F.Piles(i).Element.MyPile, DS, stg)

                    LoadsTrap(i).Segments.AddRange(T1.Segments)
                    LoadsTrap(i).StageSegments.AddRange(T1.StageSegments)

                Next


            End If


        End Sub
        ''' <summary>
        ''' Returns one settings object per stage, GetNumberOfStages() + 1 in all. Each object is a
        ''' fresh copy of that stage's settings, so changes to the list do not reach DS.Stages.
        ''' </summary>
        Public Function SetPileGroupHelicalAssumptionsListForFTpile(ByRef F As FootingModule.FootingPile, ByRef FT As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseProfiles As Boolean) As List(Of Helical_Analysis_Settings)

            Dim PA2 As New List(Of Helical_Analysis_Settings)

            '-------------------------------------------------
            ' /SECTION   2 create ground profile class
            '-------------------------------------------------
            Dim f2 As PileAnalysisProfile = Nothing
            If UseProfiles = True Then f2 = PileAnalysisProfile.ReturnApplicableAnalysisProfile(F.Element.MyPile.PileInstallMethod, MOD_PIleAnalysisProfile.PileAnalysisProfiles)
            If f2 IsNot Nothing Then

                ' With profiles enabled, this branch runs only when an applicable profile exists
                ' for the pile's install method; otherwise the stage settings are used.

                'create FOUNTATION analysis Method - same for every pile???
                f2.H.LateralAssume.AnalysisType = 0      'user defined group
                f2.H.LateralAssume.HeadIsFixedForRotation = FT.PilesAreFixed   'HeadIsFixedForRotation

                f2.H.LateralAssume.SetDefaultDX(DS.ProjectInfo)

                f2.H.PerformSettlementAnalysis = True

                For j As Integer = 0 To DS.GetNumberOfStages()

                    Dim s1 As New Helical_Analysis_Settings(DS.ProjectInfo)
                    DS.Stages(j).GeneralInfo.CopyTo(s1)

                    s1.LateralAssume.AnalysisType = 0      'user defined group
                    s1.LateralAssume.HeadIsFixedForRotation = FT.PilesAreFixed
                    s1.PerformSettlementAnalysis = True

                    ' Only the bearing formulation, the shaft friction method and the adhesion
                    ' mode come from the profile. All other settings follow the stage.
                    s1.BearingCapacityFormulation = f2.H.BearingCapacityFormulation
                    s1.Shaft_Friction_Method = f2.H.Shaft_Friction_Method
                    s1.MyTB.Adhesion_Mode = f2.H.MyTB.Adhesion_Mode

                    'not needed only for single pile analsysi in this group
                    s1.PerformDepthAnalysis = False

                    'override - IgnoreWaveLoads - for pile cap analysis these are converted to piertributary settlement and gains in axila capacity for arootment loads.
                    s1.LateralAssume.IgnoreWaveLoads = True

                    ' A profile DFRC of zero or less keeps the stage value.
                    If f2.H.DFRC > 0 Then s1.DFRC = f2.H.DFRC

                    PA2.Add(s1)
                Next

            Else

                For j As Integer = 0 To DS.GetNumberOfStages()

                    'trapped args PA2 is a local copy of the H in the 
                    Dim s1 As New Helical_Analysis_Settings(DS.ProjectInfo)
                    DS.Stages(j).GeneralInfo.CopyTo(s1)

                    'create FOUNTATION analysis Method - same for every pile???
                    s1.LateralAssume.AnalysisType = 0      'user defined group
                    s1.LateralAssume.HeadIsFixedForRotation = FT.PilesAreFixed
                    ' Both branches ignore wave loads and skip depth analysis, so the group run
                    ' never picks up wave loads through these settings.
                    s1.LateralAssume.IgnoreWaveLoads = True
                    s1.PerformSettlementAnalysis = True
                    s1.PerformDepthAnalysis = False

                    'SET CURRENT aSETTINGS ABOVE TO EACH STAGE ASSUMPTION
                    PA2.Add(s1)
                Next
            End If

            Return PA2

        End Function


    End Class

End Module
