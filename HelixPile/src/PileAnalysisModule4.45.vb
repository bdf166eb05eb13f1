Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Builds and runs a single-pile lateral model for one stage. It places the pile at its
        ''' ground-surface intersection and picks the boring there, then sets axial and shaft
        ''' springs. It feeds water table, soil layers, pile properties and all loads into a fresh
        ''' PileModel, and runs the FEM analysis only for the qualifying model type or
        ''' deep-foundation mode. The return value is the code from the last FEM run, or the initial
        ''' constant if no run happens.
        ''' </summary>
        Public Function PerformLateralAnalysisOneStage(ByRef istage As Integer,
                                  ByRef analysisType As Integer,
                              ByVal MakeMesh As Boolean,
                       ByRef Sect As SummaryTableBuilder.DesignSection,
                           ByRef Pile As MOD_Helical.Helical_Pile,
                           ByRef w As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                           ByRef Pres As MOD_HelicalPileResults.HelicalPileResults,
                         ByRef PileLoads As Loads.LoadGroup,
                           ByRef Ponded As SummaryTableBuilder.LoadCalculator,
                          ByRef SurcargeLoadOnWaterTable As Double,
                           ByRef Dn As SummaryTableBuilder.LoadCalculator,
                           ByRef NstageDownDrag As Integer,
                           ByVal addSideConcurrentSpOnAxialSprings As Boolean,
                           ByRef DownDrag As SummaryTableBuilder.LoadCalculator,
                           ByRef Prj As CountryLookup.ProjectModel,
                           ByVal RunAxial As Boolean,
                           Optional ByRef pilenumber As Integer = 0) As Integer


            ' existcode keeps this constant unless the FEM branch below runs, so callers see the
            ' constant whenever that branch is skipped.
            Dim existcode As Integer
            existcode = BinaryResources.GetInt(1)
            Dim bor1 As BoringHelpers.Boring

            ' z is replaced at once by the X of the pile's intersection with this stage's surface.
            ' The boring and the water elevation are therefore both taken where the pile meets the
            ' ground, not at the pile's own X.
            Dim z As Double = Pile.X
            Dim grad = Pile.PileSurfaceIntersect(istage, Sect)
            z = grad.X
            bor1 = Sect.BoringAtX(z, istage, Prj.Sleeves)


            ' h selects the entry of CountryLookup.HelicalAnchors used for pile properties.
            ' Non-helical piles use a fixed constant index instead of their own Index.
            Dim h = Pile.Index
            If Not Pile.IsHelical() Then h = BinaryResources.GetInt(1)
            FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 60225))
            ' Springs are set into the stage's stress points first, because the downdrag
            ' adjustment below modifies those same stress points.
            SetPileAxialPYspringsForOpenSees(istage, PileLoads, Sect, Pile, w, Pres, RunAxial)

            ' This uses And, not AndAlso, so both sides are evaluated. The adjustment needs both a
            ' downdrag calculator and a downdrag stage count above the constant.
            If Not Dn Is Nothing And NstageDownDrag > BinaryResources.GetInt(1) Then
                DownDragModule.DownDragLoadCalculator.AdjustShaftSpringsForDownDrag(Pres.StressPoints(istage), NstageDownDrag)
            End If

            ' A new model is built on every call, so nothing carries between stages except what is
            ' written into Pres.
            Dim eq As New PileAnalysisModule2.PileModel

            FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 62023))

            eq.inputGeneral(w.LateralAssume, analysisType)

            Dim watelv As Double
            Dim iwat As Integer
            watelv = FlowBoundaryHelpers.Water_EL(istage, z, Sect, iwat)
            FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 58113))
            eq.addWaterTable(watelv, Sect.Water().Height, Sect.ProjectInfo)

            FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 58582))
            With eq
                ' Each layer runs from its own elevation up to the next layer's elevation. The
                ' last layer has no next entry, so its upper bound comes from a fixed constant
                ' instead.
                For i = BinaryResources.GetInt(0) To bor1.Nlayers() Step BinaryResources.GetInt(0)
                    Dim floor, ceiling As Single
                    floor = bor1.EL(i)
                    If i = bor1.Nlayers() Then
                        ceiling = BinaryResources.GetFloat(62)
                    Else
                        ceiling = bor1.EL(i + BinaryResources.GetInt(0))
                    End If
                    .addSoilLayer(Prj.Sleeves(bor1.Layers(i).SoilTypeIndex), floor, ceiling)
                Next
            End With

            ' The correction runs only after every layer has been added. It takes its elevation
            ' from the layer at the constant index.
            If Not w.LateralAssume.IgnoreGeorgiadisCorrect Then
                FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 63532))
                eq.ImplementGeorgiadisCorrection(bor1.Layers(BinaryResources.GetInt(0)).EL)
            End If

            FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 57671))
            ' The property table entry comes from h, set above, so non-helical piles all share one
            ' entry.
            eq.addPileProperties(CountryLookup.HelicalAnchors(h), Pile, Pres)

            FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 60632))
            eq.addPointLoads(PileLoads, istage)
            eq.addPointDynamicLoads(PileLoads, istage)
            eq.addPrestress(Pile.IsPrestressed(istage), Pile.Prestress(istage), Pile.Lfree)

            FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 59410))
            ' Ponded loads are added with no Nothing check, unlike Dn and DownDrag. Those two are
            ' added only when both the calculator and its Segments exist.
            eq.addTrapezoidLoads(Ponded, istage)

            If Not Dn Is Nothing AndAlso Not Dn.Segments Is Nothing Then
                FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 57602))
                eq.addTrapezoidLoads(Dn, istage)
            End If

            If Not DownDrag Is Nothing AndAlso Not DownDrag.Segments Is Nothing Then
                FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 63165))
                eq.addTrapezoidLoads(DownDrag, istage)
            End If

            ' MidSlabMovement starts from one constant. Helical piles switch it to the other only
            ' when the cylinder-method ultimate capacity is below the individual-plate tension
            ' capacity for this stage. For example, 120 against 150 switches it, while 150 against
            ' 150 leaves it as it was.
            Dim MidSlabMovement As Boolean = BinaryResources.GetInt(1) <> 0
            If Pile.IsHelical() Then
                If Pres.FXcylinderMethod_ULT(istage) < Pres.FXindividualPlateTension_ULT(istage) Then MidSlabMovement = BinaryResources.GetInt(0) <> 0
            End If


            Dim axi As String
            axi = UnitConversions.LineSeparator
            ' Both conditions are evaluated (Or). When neither holds, no FEM run happens,
            ' existcode keeps its initial value and PYCurves2 is left untouched.
            If Sect.ModelType = BinaryResources.GetInt(1) Or Sect.DeepFNDanalysisMode > BinaryResources.GetInt(1) Then
                FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 60080))
                eq.ParseMeshsingle3D(Pres.StressPoints(istage), istage, Pres.MyTipPlate, Pres.MyPlates, MidSlabMovement)

                FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 63123) & axi)
                FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 60007) & axi & TextDecoder.Decode("", 63455))
                FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 61744) & axi)
                ' The first run writes into LateralPY. If the model then reports the matching
                ' analysis type, a second run writes into LateralPY_YY and its code replaces the
                ' first one.
                existcode = eq.Run3DFEMSinglePileAnalysis(Pile, Prj.GeneralInfo, Pres.StressPoints(istage), Pres.LateralPY(istage).PY, BinaryResources.GetInt(1))
                If eq.PrimaryResults.AnalysisType = BinaryResources.GetInt(0) Then
                    FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 63123) & axi)
                    FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 60007) & axi & TextDecoder.Decode("", 63455))
                    FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 61744) & axi)
                    existcode = eq.Run3DFEMSinglePileAnalysis(Pile, Prj.GeneralInfo, Pres.StressPoints(istage), Pres.LateralPY_YY(istage).PY, BinaryResources.GetInt(0))
                End If
                ' The P-Y springs are read back only after both possible runs have finished, using
                ' the surcharge on the water table.
                Pres.PYCurves2 = eq.getLateralPYsprings(Pile, SurcargeLoadOnWaterTable)
            End If

            ' Combined stress-point results are set whether or not the FEM branch ran.
            Pres.SetCombinedStressPointResults()

            ' The structural check gets the whole HelicalAnchors table rather than the entry
            ' chosen by h.
            If MakeMesh Then
                FileUtilities.DefaultLog.WriteMSG(TextDecoder.Decode("", 63669))
                Call CalculateStructuralCapacityWithCodesStressPoints(
                    istage, Pile, Sect, CountryLookup.HelicalAnchors(), Pres.StressPoints(istage), w, Pres, PileLoads, BinaryResources.GetInt(0) <> 0, addSideConcurrentSpOnAxialSprings, Prj)
            End If
            Return existcode

        End Function
        ''' <summary>
        ''' Analyzes a whole pile cap across all stages. It computes interaction series, an optional
        ''' P-Q raft response, and per-pile settings, loads and supports, then runs each pile's
        ''' analysis. After resetting the spring and graphics lists, it runs the per-stage P-Y group
        ''' analyses and then one FEM group analysis, and finishes with combined results, cap checks
        ''' and summaries.
        ''' </summary>
        Public Sub AnalyzePileCapComplete(ByRef footing As FootingModule.Footing, ByRef P As SummaryTableBuilder.DesignSection,
                ByRef istage As Integer, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef Optimize As Boolean, ByRef stagesLoad As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef project As CountryLookup.ProjectModel)
            Dim nstages = P.GetNumberOfStages
            Dim current_stage = P.GetNumberOfStages
            Dim nPiles = footing.Piles.Count - BinaryResources.GetInt(0)
            ' A raft with too few piles shows a message and exits before RES is reset, so earlier
            ' results stay in place.
            If nPiles < BinaryResources.GetInt(1) And (If(footing.TreatAsPileRaft, 1, 0) = BinaryResources.GetInt(1)) Then
                MsgBox(TextDecoder.Decode("", 59370), CType(BinaryResources.GetInt(174), MsgBoxStyle))
                Exit Sub
            End If
            footing.RES.Reset(current_stage)
            ' These fixed values go to the lateral factor calculation in the order Pa,
            ' FrictionAngle, TanDelta, TaperAngle.
            Dim FrictionAngle As Double = BinaryResources.GetDouble(16)
            Dim TanDelta As Double = BinaryResources.GetDouble(1)
            Dim TaperAngle As Double = BinaryResources.GetDouble(383)
            Dim Pa As Double = BinaryResources.GetDouble(92)

            Dim Px(nPiles + BinaryResources.GetInt(0) - 1), Py(nPiles + BinaryResources.GetInt(0) - 1), Pz(nPiles + BinaryResources.GetInt(0) - 1) As LoadAnalysis.LoadSeries

            ' The arrays go in as Py, Pz, Px but reach Analyze as Px, Py, Pz. The callee's
            ' parameter order decides which series each array receives.
            Call CalculatePXPYlateralInteractionFactors(footing, Py, Pz, Px, nstages,
                        Pa, FrictionAngle, TanDelta, TaperAngle, P)
            Dim p_x(nPiles + BinaryResources.GetInt(0) - 1), p_y(nPiles + BinaryResources.GetInt(0) - 1) As LoadAnalysis.LoadSeries
            ' p_x and p_y go in in this order but are passed to Analyze as p_y then p_x.
            Call CalculatePZaxialInteractiorFactors(footing, p_x, p_y, nstages, P, Soils, project)
            Dim pqResponse As MOD_HelicalPileResults.PYresponse
            Dim P_Q As SoilStressUpdater.SettlementCalculator
            Dim Qult As Double

            ' Qult is passed below without being assigned, so it enters SetPQresponse as the
            ' Double default 0.
            P_Q = New SoilStressUpdater.SettlementCalculator(BinaryResources.GetDouble(11))

            ' The same P-Q parameters are passed to both group analyses later, so changing them
            ' affects the P-Y and the FEM runs alike.
            Dim Flag2D3D As Integer = BinaryResources.GetInt(1)
            Dim LimitingZ3D As Double = BinaryResources.GetDouble(82)
            Dim intMax As Boolean = BinaryResources.GetInt(0) <> 0
            Dim Nstrips As Integer = BinaryResources.GetInt(1)
            ' pqResponse stays Nothing for footings not treated as a raft, and it is passed as
            ' Nothing to both group analyses.
            If footing.TreatAsPileRaft Then
                Try
                    pqResponse = P_Q.SetPQresponse(footing, BinaryResources.GetInt(1), footing.CenterX, footing.CenterY, Soils, Qult, LimitingZ3D,
                    P, intMax, Nstrips, Flag2D3D, BinaryResources.GetInt(42))
                    Dim zeroCapacity As Boolean = BinaryResources.GetInt(1) <> 0
                    With pqResponse
                        ' If every pressure from the starting index on equals the reference
                        ' constant, zeroCapacity keeps its start value. The curve is then rebuilt
                        ' as zero-filled arrays carrying one set point.
                        For i = BinaryResources.GetInt(1) To .P.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                            If .P(i) <> BinaryResources.GetDouble(8) Then zeroCapacity = BinaryResources.GetInt(0) <> 0
                        Next
                        If Not zeroCapacity Then
                            ReDim .P(BinaryResources.GetInt(2) - 1)
                            ReDim .y(BinaryResources.GetInt(2) - 1)
                            .P(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(426)
                            .y(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(9)
                        End If
                    End With
                Catch ex As Exception
                    ' RES was already reset above, so an error here leaves the footing reset but
                    ' not reanalysed.
                    MsgBox(ex.Message, CType(BinaryResources.GetInt(174), MsgBoxStyle))
                    Exit Sub
                End Try
            End If


            ' These lists are parallel and filled in pile order. stResults is declared outside the
            ' loop, so an iteration that neither looks it up nor rebuilds it reuses the previous
            ' pile's profile.
            Dim stlists As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            Dim Piloadlist As New List(Of Loads.LoadGroup)
            Dim BeamElementloadlist As New List(Of SummaryTableBuilder.LoadCalculator)
            Dim sp = New List(Of MOD_Helical.Helical_Pile)
            Dim stResults As PileProfileModule.AnalysisProfile
            For i = BinaryResources.GetInt(1) To footing.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                footing.Piles(i).Element.MyRes.MyTipPlate.RedimStages(current_stage)
                If Optimize Then
                    stResults = PileProfileModule.AnalysisProfile.ReturnApplicableAnalysisProfile(footing.Piles(i).Element.MyPile.PileInstallMethod, PileProfileModule.PileAnalysisProfiles, P.ProjectInfo)
                End If
                If (If(Optimize, 1, 0) = BinaryResources.GetInt(1)) Or (stResults Is Nothing) Then
                    stResults = New PileProfileModule.AnalysisProfile(P.ProjectInfo)
                    stResults.Options = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(P.ProjectInfo)
                    stResults.MethodCodes.Add(footing.Piles(i).Element.MyPile.PileInstallMethod)
                    P.Stages(BinaryResources.GetInt(1)).GeneralInfo.CopyTo(stResults.Options)
                End If
                stResults.Options.LateralAssume.AnalysisType = BinaryResources.GetInt(1)
                stResults.Options.LateralAssume.HeadIsFixedForRotation = footing.PilesAreFixed
                stResults.Options.LateralAssume.SetDefaultDX(P.ProjectInfo)
                stResults.Options.PerformSettlementAnalysis = BinaryResources.GetInt(0) <> 0
                ' Piloadlist(i) is read right after Add, which works only while i equals the
                ' list's count before the Add.
                Piloadlist.Add(New Loads.LoadGroup)
                Piloadlist(i).AddLoad(nstages)
                Piloadlist(i).CalculateAllLoadsAllStages(P, -1)
                BeamElementloadlist.Add(New SummaryTableBuilder.LoadCalculator)
                Dim Fy As New MOD_Helical.Helical_Pile
                ' The support is copied before Redim_InputDataNstages runs at the end of this
                ' iteration, so the copy sees the pile's data before the resize.
                footing.Piles(i).Element.MyPile.CopySupport(footing.Piles(i).Element.MyPile, Fy, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                ' The body does not use j, so the net effect is Fy.Z set to the footing base
                ' elevation whenever the loop runs at least once.
                For j = BinaryResources.GetInt(1) To Fy.Li.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Fy.Z = footing.BaseElevation
                Next
                sp.Add(Fy)
                stlists.Add(stResults.Options)
                footing.Piles(i).Element.MyPile.Redim_InputDataNstages(nstages, BinaryResources.GetInt(0) <> 0)
            Next
            Dim bo1 As New PileAnalyzer
            ' The module flag is set only around the per-pile analysis loop and is switched back
            ' afterwards.
            MOD_PileSettlementAnalysis.EnableLateralPileAnalysis = BinaryResources.GetInt(1) <> 0
            If footing.Piles.Count > BinaryResources.GetInt(0) Then
                For i = BinaryResources.GetInt(1) To footing.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    footing.Piles(i).Element.MyPile.IsNotRedundant = BinaryResources.GetInt(0) <> 0
                Next
            End If
            For i = BinaryResources.GetInt(1) To footing.Piles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim Length1 = footing.Piles(i).Element.nPlates()
                ' Results are resized for nstages before the active flags and Analyze write into
                ' them. Each pile inherits the footing's active flag for every stage.
                footing.Piles(i).Element.MyRes.Redim_ResultsNstages(nstages, BinaryResources.GetInt(1) <> 0, Length1)
                For j = BinaryResources.GetInt(1) To nstages Step BinaryResources.GetInt(0)
                    footing.Piles(i).Element.MyRes.IsActive(j) = footing.IsActive(j)
                Next

                ' The boring is taken at each pile's own X, so piles at different positions can
                ' see different soil.
                Dim BH As BoringHelpers.Boring = P.BoringAtX(footing.Piles(i).Element.X(), BinaryResources.GetInt(1), Soils)

                Dim st = SetPileGroupHelicalAssumptionsListForFTpile(footing.Piles(i), footing, P, Optimize)

                ' One analyzer instance is shared by all piles. st supplies the per-stage settings
                ' that are read again by stage index below.
                Call bo1.Analyze(project, Soils, P, istage, footing.Piles(i).Element.MyPile, st, footing.Piles(i).Element.MyRes, BH, Piloadlist(i), BeamElementloadlist(i),
                                 BinaryResources.GetInt(0) <> 0, Px(i).Values, Py(i).Values, Pz(i).Values, p_y(i).Values, p_x(i).Values)

                ' These are overwritten after Analyze, so whatever Analyze left in them is
                ' discarded.
                footing.Piles(i).Element.MyRes.LateralCritical_COMB.DX = BinaryResources.GetDouble(8)
                footing.Piles(i).Element.MyRes.LateralCritical_COMB.M = BinaryResources.GetDouble(8)
                footing.Piles(i).Element.MyRes.LateralCritical_COMB.Fx = BinaryResources.GetDouble(8)


                ' Preserve keeps existing LateralPY entries. LateralPY_YY is not resized here, so
                ' it must already hold an entry for every j used below.
                ReDim Preserve footing.Piles(i).Element.MyRes.LateralPY(nstages + BinaryResources.GetInt(0) - 1)
                For j = BinaryResources.GetInt(1) To nstages Step BinaryResources.GetInt(0)
                    Call footing.Piles(i).Element.MyRes.Redim_LateralStageResults(footing.Piles(i).Element.MyRes.LateralPY(j), st(j))
                    Call footing.Piles(i).Element.MyRes.Redim_LateralStageResults(footing.Piles(i).Element.MyRes.LateralPY_YY(j), st(j))

                Next

            Next
            MOD_PileSettlementAnalysis.EnableLateralPileAnalysis = BinaryResources.GetInt(0) <> 0
            ' These lists are cleared here and get exactly one new entry per stage in the loop
            ' below, so they end up indexed by stage.
            footing.PileSprings.Clear()
            footing.PileSpringGroups.Clear()
            footing.DeformModels.Clear()
            Dim noOfBC As Integer
            noOfBC = footing.RestrainSlabSprings.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To noOfBC Step BinaryResources.GetInt(0)
                ' ReDim without Preserve discards any earlier restraint values for every boundary
                ' condition.
                ReDim footing.RestrainSlabSprings(i).Rx(nstages + BinaryResources.GetInt(0) - 1)
                ReDim footing.RestrainSlabSprings(i).Ry(nstages + BinaryResources.GetInt(0) - 1)
                ReDim footing.RestrainSlabSprings(i).Rz(nstages + BinaryResources.GetInt(0) - 1)
            Next i
            ' Side-wall and wave/flow pressures are set for all stages before the stage loop.
            ' Pile-cap side-wall pressures are added only when ModelType is 0.
            SoilSpringSetup.MseCalculator.SetSideWallResultsForFooting(P, footing, project)
            CalculateWaveAndFlowPressuresForAllStagesSingleFooting(P, footing, footing.RES, project, BinaryResources.GetInt(0) <> 0)
            If P.ModelType = 0 Then
                SoilSpringSetup.MseCalculator.SetPileCapSideWallPressures(footing, P, project)
            End If
            ' Both lists are cleared here and are not refilled by this routine.
            footing.FeSlabs.Clear()
            footing.ShellCoordinators.Clear()
            For i = BinaryResources.GetInt(1) To nstages Step BinaryResources.GetInt(0)
                footing.PileSprings.Add(New DeformationPlotHelpers.DeformationPlot)
                footing.PileSpringGroups.Add(New List(Of DeformationPlotHelpers.DeformationPlot))
                footing.DeformModels.Add(New DeformationPlotHelpers.PileGraphicsData)

                If footing.IsActive(i) Then
                    Dim st = SetPileGroupHelicalAssumptionsListForFTstage(i, footing, P, Optimize)
                    ' Wave trap segments are appended to BeamElementloadlist, so they stay in
                    ' place for the FEM group analysis that runs after this loop.
                    SetTrapLoadsForPileWavesGroupAnalysis(footing, P, i, BeamElementloadlist)
                    ' Only ModelType 0 runs a per-stage analysis; any other model type does
                    ' nothing inside the loop.
                    Select Case P.ModelType
                        Case 0
                            bo1.PerformPYAnalysisPilegroup(footing, i, P.Stages(i).GeneralInfo.LateralAssume.AnalysisType, BinaryResources.GetInt(1) <> 0, P, footing.Piles, st, Piloadlist,
                                    BeamElementloadlist, Px, p_x, p_y, Py, Pz, pqResponse, Soils, P_Q, LimitingZ3D, intMax, Nstrips, Flag2D3D, project)
                    End Select
                End If
            Next i
            If P.ModelType = BinaryResources.GetInt(0) Then
                ' The FEM group analysis runs once for all stages, after the per-stage loop, with
                ' the same load lists and P-Q inputs.
                bo1.PerformFEMAnalysisPilegroup(footing, BinaryResources.GetInt(1), nstages, P.Stages(BinaryResources.GetInt(20)).GeneralInfo.LateralAssume.AnalysisType, BinaryResources.GetInt(1) <> 0, P, footing.Piles, Piloadlist, BeamElementloadlist, Px, p_x, p_y, Py, Pz, pqResponse, Soils, P_Q, LimitingZ3D, intMax, Nstrips, Flag2D3D)
            End If
            ' Combined deflections and moments must be set for all stages before the cap checks
            ' read them.
            Call SetPileCombinedDXallStages(footing.Piles)

            SetCombinedMomentsAllStages(footing.Piles)
            CalculatePileCapsAndChecksAllStages(footing, P, Optimize, BinaryResources.GetInt(0) <> 0, project)
            Call Set3DgraphCapResults(footing)

            ' The summaries come last because they depend on the cap check results.
            Call SummarizeCriticalLateralPileResultsFooting(footing)
            Call SetCriticalSummaryResults(footing.RES.Axial, footing)
        End Sub
    End Class
End Module
