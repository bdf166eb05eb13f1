' Runs lateral analyses for a single pile stage and the full analysis of a pile cap with its
' piles. The basic stage routine forwards the design section's first anchor to the full stage
' routine. That routine builds a p-y pile model from boring, water, pile and load data. It then
' either writes a Tcl model to the OpenSees directory and reads results back, or builds a
' slab-pile mesh model, before combining stress point results. The pile-cap routine prepares
' interaction factors and an optional raft response, analyzes each pile alone with lateral
' analysis switched off, then runs a group p-y or FEM analysis for each active stage and combines
' the results.
Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator


        ''' <summary>
        ''' Uses the first anchor's pile, results and loads with the stage's general settings and
        ''' always asks for capacity recalculation; downdrag and wave loads are passed as Nothing,
        ''' so those load steps are skipped.
        ''' </summary>
        Public Sub PerformLateralAnalysisOneStageBasic(ByRef iST As Integer, ByRef LatAnalysisType As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef FS_RES As Double, ByRef iNeutralZone As Integer, OptPassCriticalToRES As Boolean, ByRef P3 As CountryLookup.ProjectModel, OptExamineFINS As Boolean)

            PerformLateralAnalysisOneStage(iST, LatAnalysisType, True, DS, DS.Anchors3(0).MyPile, DS.Stages(iST).GeneralInfo, DS.Anchors3(0).MyRes, DS.Anchors3(0).MyLoads, DS.Anchors3(0).myLoadsTrap, FS_RES, Nothing, iNeutralZone, OptPassCriticalToRES, Nothing, P3, OptExamineFINS)

        End Sub

        ''' <summary>
        ''' Steps run in a fixed order: axial springs, model general input, water, soil, pile,
        ''' loads, then solving. Downdrag loads change shaft springs only when iNeutralZone is
        ''' positive, and OptRecalcCap decides whether structural capacity is rechecked at the end.
        ''' </summary>
        Public Sub PerformLateralAnalysisOneStage(ByRef iST As Integer, ByRef LatAnalysisType As Integer, OptRecalcCap As Boolean, ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef RES As HelicalPileResults, ByRef MyAxLoads As LoadGroup, ByRef MyLoadsTrap As SummaryTableBuilder.LoadCalculator, ByRef FS_RES As Double, ByRef MyDownDragLoads As SummaryTableBuilder.LoadCalculator, ByRef iNeutralZone As Integer, OptPassCriticalToRES As Boolean, ByRef MyWaveTrapLoads As SummaryTableBuilder.LoadCalculator, ByRef P3 As CountryLookup.ProjectModel, OptExamineFINS As Boolean)

            Dim X As Double = SP.X
            ' The pile's own X is replaced by where the pile meets the surface in this stage, and
            ' the boring is chosen at that point.
            X = SP.PileSurfaceIntersect(iST, DS).X
            Dim B As BoringHelpers.Boring = DS.BoringAtX(X, iST, P3.Sleeves)

            ' i indexes ModMain.HelicalAnchors for pile properties; every non-helical pile uses
            ' entry 0.
            Dim i As Integer = SP.Index
            If SP.IsHelical = False Then i = 0

            DefaultLog.WriteMSG("a.Set axial PY springs for lateral analysis.")
            ' Axial springs are set on the stage's stress points first, because the downdrag step
            ' below adjusts those same springs.
            SetPileAxialPYspringsForOpenSees(iST, MyAxLoads, DS, SP, HA, RES, OptExamineFINS)
            If (Not MyDownDragLoads Is Nothing) And iNeutralZone > 0 Then
                DownDragAnalysis.AdjustShaftSpringsForDownDrag(RES.StressPoints(iST), iNeutralZone)
            End If

            Dim PY As New PileAnalysisModule2.PileModel
            Dim iWater As Integer
            Dim ELwater As Double

            DefaultLog.WriteMSG("b. Input general")
            With HA
                PY.inputGeneral(.LateralAssume, LatAnalysisType)
            End With

            ' Water_EL returns the water elevation for this stage and location and also fills
            ' iWater through its ByRef argument.
            ELwater = MODwater.Water_EL(iST, X, DS, iWater)
            DefaultLog.WriteMSG("c. Add water table")
            PY.addWaterTable(ELwater, DS.Water.Height, DS.ProjectInfo)

            DefaultLog.WriteMSG("d. Add soil layers")
            Dim nS As Integer = B.Nlayers
            ' Layers are numbered from 1, and each layer runs from its own top elevation down to
            ' the next layer's top. For example, with tops at 0, -5 and -12, the layers span 0 to
            ' -5, -5 to -12, and -12 to -100000, so the last layer has no practical bottom.
            For ii As Integer = 1 To nS
                Dim ELi As Single = B.EL(ii)
                Dim Elf As Single
                If ii = B.Nlayers Then Elf = -100000 Else Elf = B.EL(ii + 1)
                PY.addSoilLayer(P3.Sleeves(B.Layers(ii).SoilTypeIndex), ELi, Elf)
            Next

            With HA.LateralAssume
                ' The correction is applied unless the settings ignore it, and it is based on the
                ' top elevation of the first layer.
                If .IgnoreGeorgiadisCorrect = False Then
                    DefaultLog.WriteMSG("d2. Add Georgiadis correction")
                    PY.ImplementGeorgiadisCorrection(B.Layers(1).EL)
                End If
            End With
            DefaultLog.WriteMSG("e. Add pile properties")
            PY.addPileProperties(ModMain.HelicalAnchors(i), SP, RES)
            DefaultLog.WriteMSG("f. Add point loads")
            PY.addPointLoads(MyAxLoads, iST)
            PY.addPointDynamicLoads(MyAxLoads, iST)
            ' Prestress is read for this stage together with the pile's free length.
            PY.addPrestress(SP.IsPrestressed(iST), SP.Prestress(iST), SP.Lfree)

            DefaultLog.WriteMSG("g. Add trapezoidal loads")
            ' Downdrag and wave loads are added as extra trapezoid loads only when the object and
            ' its Segments are both present.
            PY.addTrapezoidLoads(MyLoadsTrap, iST)
            If (Not MyDownDragLoads Is Nothing) Then
                If (Not MyDownDragLoads.Segments Is Nothing) Then
                    DefaultLog.WriteMSG("g.1 Add downdrag trapezoidal loads")
                    PY.addTrapezoidLoads(MyDownDragLoads, iST)
                End If
            End If

            If (Not MyWaveTrapLoads Is Nothing) Then
                If (Not MyWaveTrapLoads.Segments Is Nothing) Then
                    DefaultLog.WriteMSG("g.2 Add wave trapezoidal loads")
                    PY.addTrapezoidLoads(MyWaveTrapLoads, iST)
                End If
            End If

            ' Fins are modeled only for helical piles whose ultimate tension by the cylinder
            ' method is below the sum from individual plates. For example, 400 against 500 adds
            ' fins, and 500 against 400 does not.
            Dim OptAddFins As Boolean = False
            If SP.IsHelical = True Then
                If RES.FXcylinderMethod_ULT(iST) < RES.FXindividualPlateTension_ULT(iST) Then
                    OptAddFins = True
                End If
            End If
            Dim ModDIR7 As String = OpenSeesDIR

            ' Model type 0, or any deep-foundation mode above 0, uses the single-pile 3D p-y path;
            ' model type 1 without that mode uses the slab-pile mesh path.
            If DS.ModelType = 0 Or DS.DeepFNDanalysisMode > 0 Then
                DefaultLog.WriteMSG("h. Parse mesh")
                PY.ParseMeshsingle3D(RES.StressPoints(iST), iST, RES.MyTipPlate, RES.MyPlates, OptAddFins)
                DefaultLog.WriteMSG("i. Directory for lateral file: " & ModDIR7)
                DefaultLog.WriteMSG("i. File: " & ModDIR7 & "analysis.tcl")
                ' The first pass uses flag 0, and its p-y results go to LateralPY for this stage.
                PY.ModelTclsingle3D(ModDIR7, "analysis", SP, FS_RES, 0)
                DefaultLog.WriteMSG("j. Directory for reading results: " & ModDIR7)
                PY.analysisResultsSingle3D(RES.StressPoints(iST), ModDIR7, RES.LateralPY(iST).PY, 0)

                ' When the solved model reports analysis type 1, the model is written and read
                ' again with flag 1, and those results go to LateralPY_YY.
                If PY.PrimaryResults.AnalysisType = 1 Then
                    DefaultLog.WriteMSG("i. Directory for lateral file: " & ModDIR7)
                    DefaultLog.WriteMSG("i. File: " & ModDIR7 & "analysis.tcl")
                    PY.ModelTclsingle3D(ModDIR7, "analysis", SP, FS_RES, 1)
                    DefaultLog.WriteMSG("j. Directory for reading results: " & ModDIR7)
                    PY.analysisResultsSingle3D(RES.StressPoints(iST), ModDIR7, RES.LateralPY_YY(iST).PY, 1)
                End If

                ' The lateral springs kept in RES come from the solved model, scaled through
                ' FS_RES.
                RES.PYlateralSprings = PY.getLateralPYsprings(SP, FS_RES)
            ElseIf DS.ModelType = 1 Then
                ' Geometry for the mesh model comes from the design section's first anchor, not
                ' from SP. FinalDepth is that pile's Z minus the Lf of its last segment; for
                ' example, Z 10 and Lf 15 give -5.
                PY.CenterX = DS.Anchors3(0).MyPile.X
                PY.BaselineValue = DS.Anchors3(0).MyPile.Y
                PY.DepthY = DS.Anchors3(0).MyPile.Z
                PY.DeckHeight = DS.Anchors3(0).MyPile.X
                PY.Thickness = DS.Anchors3(0).MyPile.Y
                PY.FinalDepth = DS.Anchors3(0).MyPile.Z - DS.Anchors3(0).MyPile.Li.Last.Lf

                Dim P2 As New PileSlabAnalysis.SlabPileModel
                Dim ModDIR3 As String = GMSHdirectory
                P2.DefineSinglePile(PY)
                P2.defineSoilMediumSinglePile(DS.BoringAtX(PY.CenterX, iST, P3.Sleeves), DS.ProjectInfo, P3.Sleeves)
                P2.GenerateMeshSingle(ModDIR3)
                P2.AddSoilPostProcessing(RES.soilMeshResults, iST)

                ' The single pile is wrapped as a footing pile at local origin 0,0 and placed in a
                ' one-item list, so the group recording routine can process it.
                Dim FP As New FootingModule.FootingPile
                FP.Element.MyPile = SP
                FP.localX = 0#
                FP.localY = 0#
                FP.Element.MyRes = RES
                FP.Element.MyLoads = MyAxLoads
                FP.Element.myLoadsTrap = MyLoadsTrap

                Dim TLL As New List(Of FootingModule.FootingPile)
                TLL.Add(FP)
                P2.recordTclModelSingle(ModDIR7, "PilegroupAnalysis", TLL, iST, RES.soilMeshResults(iST), FS_RES, HA.LateralAssume, LatAnalysisType)
            End If

            ' Combined stress point results are set after either model path, before any capacity
            ' check reads them.
            RES.SetCombinedStressPointResults()

            If OptRecalcCap = True Then
                DefaultLog.WriteMSG("k. Recalculate structural capacity")
                CalculateStructuralCapacityWithCodesStressPoints(iST, SP, DS, ModMain.HelicalAnchors, RES.StressPoints(iST), HA, RES, MyAxLoads, True, OptPassCriticalToRES)

            End If

        End Sub

        ''' <summary>
        ''' Results for every stage are reset and filled here. Per-pile arrays are indexed by pile
        ''' position in F.Piles, and stage loops run from 0 to nStages inclusive.
        ''' </summary>
        Public Sub AnalyzePileCapComplete(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef DSindex As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef OptUsePileProfileSettings As Boolean, ByRef HAsingle As List(Of Helical_Analysis_Settings), ByRef P3 As CountryLookup.ProjectModel)

            Dim nStages = DS.GetNumberOfStages
            Dim nStagesIn = DS.GetNumberOfStages
            Dim MaxI = F.Piles.Count - 1
            ' A footing with no piles may continue only when it is treated as a pile raft;
            ' otherwise the user is warned and the routine exits before any results are reset.
            If MaxI < 0 And F.TreatAsPileRaft Then
            Else
                If MaxI < 0 Then
                    MsgBox("Treat as a raft option is essential for foundations without piles. Analysis aborted.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If
            F.RES.Reset(nStagesIn)
            ' These fixed factors feed only the lateral interaction factor calculation below.
            Dim FS_RES As Double = 0.1
            Dim FS_LAT_AXIAL As Double = 0.25
            Dim Factor_Dyn_Over_Sta As Double = 0.67
            Dim LatCapMult As Double = 6

            ' Each series array holds one entry per pile. With no piles, MaxI is -1 and the arrays
            ' are empty.
            Dim PXLATres(MaxI) As LoadAnalysis.LoadSeries
            Dim PY_YYRes(MaxI) As LoadAnalysis.LoadSeries
            Dim PZaxialSX(MaxI) As LoadAnalysis.LoadSeries
            CalculatePXPYlateralInteractionFactors(F, PY_YYRes, PZaxialSX, PXLATres, nStages, LatCapMult, FS_RES, FS_LAT_AXIAL, Factor_Dyn_Over_Sta, DS)

            Dim PZAub(MaxI) As LoadAnalysis.LoadSeries
            Dim PZaud(MaxI) As LoadAnalysis.LoadSeries
            CalculatePZaxialInteractiorFactors(F, PZAub, PZaud, nStages, DS, MySoils)

            Dim P0con As PYresponse
            Dim DZsettle As New FootingSettlementCalculator(2)
            Dim P0cur As Double
            Dim iMode As Integer = 0
            Dim P0incr As Double = 0.2
            Dim OptBoundSurchargeForBearingOnly As Boolean = True
            Dim ReducStage As Integer = 0

            ' For a pile raft, a pressure-settlement response is computed at the footing center
            ' with the settings set above; DZsettle and these same settings are later passed on to
            ' the group analysis.
            If F.TreatAsPileRaft Then
                Try
                    ' If this call throws, the user is told and the group analysis
                    ' stops.
                    P0con = DZsettle.SetPQresponse(F, 0, F.CenterX, F.CenterY, MySoils, P0cur, P0incr, DS, OptBoundSurchargeForBearingOnly, ReducStage, iMode, 20)
                    Dim NonZero As Boolean = False
                    ' If P0con.P were Nothing, GetUpperBound would throw here, and the Catch below
                    ' would report it and stop.
                    For i = 0 To P0con.P.GetUpperBound(0)
                        If Not P0con.P(i) = 0 Then NonZero = True
                    Next
                    ' An all-zero curve is replaced by three points where only the last is
                    ' non-zero: P 0.0001 at y 1, a small positive slope.
                    If NonZero = False Then
                        P0con.P = New Double(2) {}
                        P0con.y = New Double(2) {}
                        P0con.P(2) = 0.0001
                        P0con.y(2) = 1
                    End If
                Catch ex As Exception
                    MsgBox("Raft settlement response could not be calculated: " & ex.Message & " Analysis aborted.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End Try
            End If

            Dim HAgrp As New List(Of Helical_Analysis_Settings)
            Dim TTLgrp As New List(Of SummaryTableBuilder.LoadCalculator)
            Dim MyLoadGroup As New List(Of LoadGroup)
            Dim SPlist As New List(Of Helical_Pile)

            For i = 0 To MaxI

                ' Tip plate results are sized for the stage count before the profile and loads are
                ' prepared.
                F.Piles(i).Element.MyRes.MyTipPlate.RedimStages(nStagesIn)
                Dim PA As PIleAnalysisProfile
                ' The profile is looked up by the pile's install method. If profiles are not used,
                ' or none matches, a new profile is built from stage 0's general settings.
                If OptUsePileProfileSettings Then
                    PA = PileAnalysisProfile.ReturnApplicableAnalysisProfile(F.Piles(i).Element.MyPile.PileInstallMethod, MOD_PIleAnalysisProfile.PileAnalysisProfiles)
                End If
                If OptUsePileProfileSettings = False Or PA Is Nothing Then
                    PA = New PIleAnalysisProfile(DS.ProjectInfo)
                    PA.H = New Helical_Analysis_Settings(DS.ProjectInfo)
                    PA.PileInstallMethods.Add(F.Piles(i).Element.MyPile.PileInstallMethod)
                    DS.Stages(0).GeneralInfo.CopyTo(PA.H)
                End If
                ' Whatever the profile source, these settings are forced: lateral analysis type 0,
                ' head fixity taken from the footing, and settlement analysis on.
                PA.H.LateralAssume.AnalysisType = 0
                PA.H.LateralAssume.HeadIsFixedForRotation = F.PilesAreFixed
                PA.H.LateralAssume.SetDefaultDX(DS.ProjectInfo)
                PA.H.PerformSettlementAnalysis = True

                MyLoadGroup.Add(New LoadGroup)
                MyLoadGroup(i).AddLoad(nStages)
                MyLoadGroup(i).CalculateAllLoadsAllStages(DS)

                TTLgrp.Add(New SummaryTableBuilder.LoadCalculator())
                ' A copy of the pile is made with its z set to the footing base elevation; the
                ' original pile's stage input is then resized.
                Dim SPcopy = New Helical_Pile
                F.Piles(i).Element.MyPile.CopySupport(F.Piles(i).Element.MyPile, SPcopy, True, True)
                For j = 0 To SPcopy.Li.Count - 1
                    SPcopy.z = F.BaseElevation
                Next
                SPlist.Add(SPcopy)
                HAgrp.Add(PA.H)
                F.Piles(i).Element.MyPile.Redim_InputDataNstages(nStages, True)
            Next

            Dim PA1 As New PileAnalysisCalculator()
            ' The global lateral flag stays off while each pile is analyzed alone and is switched
            ' back on after the loop.
            EnableLateralPileAnalysis = False
            ' Piles are flagged as not redundant only when the footing has more than one.
            If F.Piles.Count > 1 Then
                For i = 0 To F.Piles.Count - 1
                    F.Piles(i).Element.MyPile.IsNotRedundant = True
                Next
            End If
            For i = 0 To F.Piles.Count - 1
                Dim nPlateStations As Integer = F.Piles(i).Element.nPlates
                F.Piles(i).Element.MyRes.Redim_ResultsNstages(nStages, False, nPlateStations)

                ' Each pile's stage activity is copied from the footing's, so inactive footing
                ' stages are inactive for every pile.
                For j = 0 To nStages
                    F.Piles(i).Element.MyRes.IsActive(j) = F.IsActive(j)
                Next

                Dim B = DS.BoringAtX(F.Piles(i).Element.X, 0, MySoils)
                Dim FA = SetPileGroupHelicalAssumptionsListForFTpile(F.Piles(i), F, DS, OptUsePileProfileSettings)
                ' The single-pile analysis receives the predicted interaction series for this pile
                ' from the factor calculations above.
                PA1.Analyze(P3, MySoils, DS, DSindex, F.Piles(i).Element.MyPile, FA, F.Piles(i).Element.MyRes, B, MyLoadGroup(i), TTLgrp(i), True, PXLATres(i).Pred, PY_YYRes(i).Pred, PZaxialSX(i).Pred, PZaud(i).Pred, PZAub(i).Pred)

                ' Critical combined lateral values are zeroed, and the lateral p-y arrays are
                ' resized for each stage using that stage's settings.
                F.Piles(i).Element.MyRes.LateralCritical_COMB.DX = 0.0
                F.Piles(i).Element.MyRes.LateralCritical_COMB.M = 0.0
                F.Piles(i).Element.MyRes.LateralCritical_COMB.Fx = 0.0
                ReDim Preserve F.Piles(i).Element.MyRes.LateralPY(nStages)

                For j = 0 To nStages
                    F.Piles(i).Element.MyRes.Redim_LateralStageResults(F.Piles(i).Element.MyRes.LateralPY(j), FA(j))
                    F.Piles(i).Element.MyRes.Redim_LateralStageResults(F.Piles(i).Element.MyRes.LateralPY_YY(j), FA(j))
                Next
            Next

            EnableLateralPileAnalysis = True

            ' These lists are cleared and then refilled with one entry per stage, active or not,
            ' so they stay indexed by stage number.
            F.PileSprings.Clear()
            F.PileSpringGroups.Clear()
            F.DeformModels.Clear()

            ' ReDim without Preserve also clears any earlier restraint values.
            For i = 0 To F.RestrainSlabSprings.Count - 1
                ReDim F.RestrainSlabSprings(i).Rx(nStages)
                ReDim F.RestrainSlabSprings(i).Ry(nStages)
                ReDim F.RestrainSlabSprings(i).Rz(nStages)
            Next

            DeepCalculatorSimple.SetSideWallResultsForFooting(DS, F, P3)
            CalculateWaveAndFlowPressuresForAllStagesSingleFooting(DS, F, F.RES, P3, True)

            ' Side wall pressures on the cap are set only for model type 0.
            Select Case DS.ModelType

                Case 0

                    DeepCalculatorSimple.SetPileCapSideWallPressures(F, DS, P3)

                Case 1


            End Select

            For s = 0 To nStages
                F.PileSprings.Add(New DeformationPlotHelpers.DeformationPlot)
                F.PileSpringGroups.Add(New List(Of DeformationPlotHelpers.DeformationPlot))
                F.DeformModels.Add(New DeformationPlotHelpers.PileGraphicsData())
                ' Inactive stages keep their empty plot entries and get no group analysis.
                If F.IsActive(s) Then
                    Dim FmyAssume = New List(Of Helical_Analysis_Settings)
                    ' Stage settings and wave trapezoid loads are set before the group analysis
                    ' for this stage.
                    FmyAssume = SetPileGroupHelicalAssumptionsListForFTstage(s, F, DS, OptUsePileProfileSettings)
                    SetTrapLoadsForPileWavesGroupAnalysis(F, DS, s, TTLgrp)

                    ' Model type 0 runs the group p-y analysis and model type 1 the group FEM
                    ' analysis, both sharing the raft response and interaction series.
                    Select Case DS.ModelType
                        Case 0
                            PA1.PerformPYAnalysisPilegroup(F, s, DS.Stages(s).GeneralInfo.LateralAssume.AnalysisType, False, DS, F.Piles, FmyAssume, MyLoadGroup, TTLgrp, PXLATres, PZAub, PZaud, PY_YYRes, PZaxialSX, P0con, MySoils, DZsettle, P0incr, OptBoundSurchargeForBearingOnly, ReducStage, iMode, P3)

                        Case 1
                            PA1.PerformFEMAnalysisPilegroup(F, s, DS.Stages(s).GeneralInfo.LateralAssume.AnalysisType, False, DS, F.Piles, FmyAssume, MyLoadGroup, TTLgrp, PXLATres, PZAub, PZaud, PY_YYRes, PZaxialSX, P0con, MySoils, DZsettle, P0incr, OptBoundSurchargeForBearingOnly, ReducStage, iMode)
                    End Select
                End If
            Next

            ' Displacements and moments are combined over all stages before cap checks and
            ' summaries read them.
            SetPileCombinedDXallStages(F.Piles)
            SetCombinedMomentsAllStages(F.Piles)
            CalculatePileCapsAndChecksAllStages(F, DS, OptUsePileProfileSettings, True)
            Set3DgraphCapResults(F)
            SummarizeCriticalLateralPileResultsFooting(F)
            SetCriticalSummaryResults(F.RES.Axial, F.PileSprings)

        End Sub

    End Class
End Module
