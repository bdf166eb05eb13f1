' Builds and records a finite-element model of a pile group under its pile cap for one stage. Each
' pile's axial springs are reduced by group factors and given its own lateral pile model, with
' lateral factors rotated by the pile's plan angle. Those pile models and the piles' plan
' positions feed a slab-pile model. Cap loads, a mesh and post-processing are then added to that
' model, and it is written out as an OpenSees tcl model. The order matters: per-pile models must
' be finished before DefineSlabandPiles receives them, and meshing must come before
' post-processing and recording.
Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' SP, HA, MyAxLoads, MyLoadsTrap and the Pred arrays are indexed by pile position, and
        ''' each needs at least F.Piles.Count entries. Each Pred list is indexed by stage, so iST
        ''' also picks the factor used for this stage.
        ''' </summary>
        Public Sub PerformFEMAnalysisPilegroup(ByRef F As FootingModule.Footing, ByRef iST As Integer, ByRef LatAnalysisType As Integer, _
                                               ByVal OptRecalcCap As Boolean, ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As List(Of FootingModule.FootingPile), ByRef HA As List(Of Helical_Analysis_Settings), _
                                               ByRef MyAxLoads As List(Of LoadGroup), ByRef MyLoadsTrap As List(Of SummaryTableBuilder.LoadCalculator), ByRef Pred() As LoadAnalysis.LoadSeries, ByRef PRedAxial() As LoadAnalysis.LoadSeries, ByRef PRedAxialBearing() As LoadAnalysis.LoadSeries, _
                                               ByRef Predxx() As LoadAnalysis.LoadSeries, ByRef Predyy() As LoadAnalysis.LoadSeries, ByRef PYraftC As PYresponse, ByRef MySoils As List(Of EarthPressure.SoilLayer2), _
                                               ByRef tempFTC As FootingSettlementCalculator, ByRef DQ As Double, ByRef OptUseBearingLimit As Boolean, ByRef LoadMethod As Integer, ByRef qExpCorrectionMethod As Integer)

            'Calculate Pile resistance and displacement for given load
            Dim siViewLateral As New List(Of PileAnalysisModule2.PileModel)
            Dim RSI As Double
            Dim Tlft As Double
            Dim PLFT As Double
            Dim PCSs As New SoilCodeDefaults.SoilCodeSet
            ' PCSs is reset before Return_TempUserCode fills it with this stage's temporary code
            ' set, which every later use of PCSs reads.
            Reset_SoilCode(PCSs)

            'use temp SS codes
            DS.Return_TempUserCode(iST, DS.Return_UserCodeIndex, PCSs)
            ' RSI, Tlft and PLFT are the three earthquake components for the stage; earthquake
            ' loads are passed to the cap only if at least one is non-zero.
            RSI = DS.Return_EQx(iST, PCSs)
            Tlft = DS.Return_EQy(iST, PCSs)
            PLFT = DS.Return_EQz(iST, PCSs)

            'mark the piles of a group as not redundant
            Dim i As Integer
            ' Piles are flagged only when the footing has more than one pile.
            If F.Piles.Count > 1 Then
                For i = 0 To F.Piles.Count - 1
                    F.Piles(i).Element.MyPile.IsNotRedundant = True
                Next
            End If


            'Calculate structural performance parameters for each pile----------------
            Dim I2 As Integer
            Dim PCX As Double
            Dim PCS As Point
            For I2 = 0 To F.Piles.Count - 1
                Call AdjustPYfactorsForLatAnalysis(Pred(I2).Pred, HA(I2), iST, SP(I2).Element.MyPile.GetLength)
                Dim BB As BoringHelpers.Boring
                PCX = SP(I2).Element.MyPile.X
                ' The pile's surface intersection for this stage replaces its plan X, and that
                ' point picks the boring and the water-table elevation used below.
                PCS = SP(I2).Element.MyPile.PileSurfaceIntersect(iST, DS)
                PCX = PCS.X
                BB = DS.BoringAtX(PCX, iST, MySoils)
                Dim PID As Integer = SP(I2).Element.MyPile.Index
                ' Non-helical piles use PID 0, so addPileProperties reads HelicalAnchors(0) for
                ' them.
                If SP(I2).Element.MyPile.IsHelical = False Then PID = 0

                'set axial springs
                Call SetPileAxialPYspringsForOpenSees(iST, MyAxLoads(I2), DS, SP(I2).Element.MyPile, HA(I2), SP(I2).Element.MyRes, True)

                ' When IsYreduction is set, the first factor stays 1 and the stage factor goes in
                ' as its reciprocal in the second slot; otherwise the factor goes in the first
                ' slot. For example, a factor of 0.8 becomes 1.25 in the second slot.
                If PRedAxial(I2).IsYreduction = True Then
                    Call AdjustStressPointAxialPY(SP(I2).Element.MyRes.StressPoints(iST), 1, 1 / PRedAxial(I2).Pred(iST), 0)
                Else
                    Call AdjustStressPointAxialPY(SP(I2).Element.MyRes.StressPoints(iST), PRedAxial(I2).Pred(iST), 1, 0)
                End If

                'then recalculate axial capacity of the shaft at each platediplacement
                Dim I3 As Integer
                ' Plates are optional, and a pile without them skips this loop. Each plate's
                ' compression and tension curves get the same bearing factor.
                If SP(I2).Element.MyRes.MyPlates Is Nothing = False Then
                    For I3 = 0 To SP(I2).Element.MyRes.MyPlates.GetUpperBound(0)
                        If PRedAxialBearing(I2).IsYreduction = True Then
                            Call AdjustPYresponseByFactors(SP(I2).Element.MyRes.MyPlates(I3).MyPY(iST), 1, 1 / PRedAxialBearing(I2).Pred(iST), 0)
                            Call AdjustPYresponseByFactors(SP(I2).Element.MyRes.MyPlates(I3).MyPYtension(iST), 1, 1 / PRedAxialBearing(I2).Pred(iST), 0)
                        Else
                            Call AdjustPYresponseByFactors(SP(I2).Element.MyRes.MyPlates(I3).MyPY(iST), PRedAxialBearing(I2).Pred(iST), 1, 0)
                            Call AdjustPYresponseByFactors(SP(I2).Element.MyRes.MyPlates(I3).MyPYtension(iST), PRedAxialBearing(I2).Pred(iST), 1, 0)
                        End If
                    Next
                End If
                ' The tip plate gets the bearing factor on its compression curve only.
                If PRedAxialBearing(I2).IsYreduction = True Then
                    Call AdjustPYresponseByFactors(SP(I2).Element.MyRes.MyTipPlate.MyPY(iST), 1, 1 / PRedAxialBearing(I2).Pred(iST), 0)
                Else
                    Call AdjustPYresponseByFactors(SP(I2).Element.MyRes.MyTipPlate.MyPY(iST), PRedAxialBearing(I2).Pred(iST), 1, 0)
                End If

                Dim Pycv As New PileAnalysisModule2.PileModel
                Dim AnlgX As New LateralPileAnalysisAssumptions
                Dim AnlgY As New LateralPileAnalysisAssumptions
                ' Each direction gets its own copy of the lateral assumptions, so the X and Y
                ' factor adjustments stay separate and HA's own object is not changed.
                HA(I2).LateralAssume.Copy(AnlgX)
                HA(I2).LateralAssume.Copy(AnlgY)
                ' The x and y factors are blended linearly by plan angle, with a swap at 90 and
                ' 270 degrees. With Predxx 0.8, Predyy 0.6 and 30 degrees, Prx is 1/3, so XX =
                ' 0.733 and YY = 0.667. At 90 degrees XX takes Predyy, and at 180 it takes Predxx
                ' again. The branch ends meet, so the blend changes continuously with angle.
                If SP(I2).Element.AnglePlan <> 0 Then
                    Dim XX As New List(Of Double)
                    Dim YY As New List(Of Double)
                    Dim ANG As Double = Math.Abs(SP(I2).Element.AnglePlan)
                    If ANG <= 90 Then
                        Dim Prx As Double = ANG / 90
                        Dim II As Integer
                        For II = 0 To Predxx(I2).Pred.Count - 1
                            XX.Add(Predxx(I2).Pred(II) + Prx * (Predyy(I2).Pred(II) - Predxx(I2).Pred(II)))
                            YY.Add(Predyy(I2).Pred(II) + Prx * (Predxx(I2).Pred(II) - Predyy(I2).Pred(II)))
                        Next
                    ElseIf ANG <= 180 Then
                        Dim Prx As Double = (ANG - 90) / 90
                        Dim II As Integer
                        For II = 0 To Predxx(I2).Pred.Count - 1
                            XX.Add(Predyy(I2).Pred(II) + Prx * (Predxx(I2).Pred(II) - Predyy(I2).Pred(II)))
                            YY.Add(Predxx(I2).Pred(II) + Prx * (Predyy(I2).Pred(II) - Predxx(I2).Pred(II)))
                        Next
                    ElseIf ANG <= 270 Then
                        Dim Prx As Double = (ANG - 180) / 90
                        Dim II As Integer
                        For II = 0 To Predxx(I2).Pred.Count - 1
                            XX.Add(Predxx(I2).Pred(II) + Prx * (Predyy(I2).Pred(II) - Predxx(I2).Pred(II)))
                            YY.Add(Predyy(I2).Pred(II) + Prx * (Predxx(I2).Pred(II) - Predyy(I2).Pred(II)))
                        Next
                    ElseIf ANG <= 360 Then
                        Dim Prx As Double = (ANG - 270) / 90
                        Dim II As Integer
                        For II = 0 To Predxx(I2).Pred.Count - 1
                            XX.Add(Predyy(I2).Pred(II) + Prx * (Predxx(I2).Pred(II) - Predyy(I2).Pred(II)))
                            YY.Add(Predxx(I2).Pred(II) + Prx * (Predyy(I2).Pred(II) - Predxx(I2).Pred(II)))
                        Next
                    End If
                    Call AdjustPYfactorsForLatAnalysisXY(XX, AnlgX, iST, SP(I2).Element.MyPile.GetLength)
                    Call AdjustPYfactorsForLatAnalysisXY(YY, AnlgY, iST, SP(I2).Element.MyPile.GetLength)
                    Pycv.inputGeneral(AnlgX, AnlgY, 0)
                Else
                    Call AdjustPYfactorsForLatAnalysisXY(Predxx(I2).Pred, AnlgX, iST, SP(I2).Element.MyPile.GetLength)
                    Call AdjustPYfactorsForLatAnalysisXY(Predyy(I2).Pred, AnlgY, iST, SP(I2).Element.MyPile.GetLength)
                    Pycv.inputGeneral(AnlgX, AnlgY, 0)
                End If
                Dim WT As Double = MODwater.Water_EL(iST, PCX, DS, 0)
                Pycv.addWaterTable(WT, DS.Water.Height, DS.ProjectInfo)
                Dim I4 As Integer
                ' Boring layers are 1-based. Each layer's bottom is the next layer's top, and the
                ' last layer extends to -100000, so it has no finite base.
                For I4 = 1 To BB.Nlayers
                    Dim LLTop As Single = BB.EL(I4)
                    Dim LLBot As Single
                    If I4 = BB.Nlayers Then
                        LLBot = -100000
                    Else
                        LLBot = BB.EL(I4 + 1)
                    End If
                    Pycv.addSoilLayer(MySoils(BB.Layers(I4).SoilTypeIndex), LLTop, LLBot)
                Next I4
                ' The Georgiadis correction is applied unless the pile's assumptions turn it off,
                ' and it is referenced to the top of the boring, EL(1).
                If HA(I2).LateralAssume.IgnoreGeorgiadisCorrect = False Then
                    Pycv.ImplementGeorgiadisCorrection(BB.EL(1))
                End If
                Pycv.addPileProperties(ModMain.HelicalAnchors(PID), SP(I2).Element.MyPile, SP(I2).Element.MyRes)
                Pycv.addPointLoads(MyAxLoads(I2), iST)
                Pycv.addPointDynamicLoads(MyAxLoads(I2), iST)
                Pycv.addPrestress(F.Piles(I2).Element.MyPile.IsPrestressed(iST), F.Piles(I2).Element.MyPile.Prestress(iST), F.Piles(I2).Element.MyPile.Lfree)
                Pycv.addTrapezoidLoads(MyLoadsTrap(I2), iST)

                Pycv.CenterX = SP(I2).Element.MyPile.X
                Pycv.BaselineValue = SP(I2).Element.MyPile.Y
                Pycv.DepthY = SP(I2).Element.MyPile.Z
                Pycv.DeckHeight = SP(I2).Element.MyPile.X
                Pycv.Thickness = SP(I2).Element.MyPile.Y
                ' FinalDepth is Z less the Lf of the last Li segment.
                Pycv.FinalDepth = SP(I2).Element.MyPile.Z - SP(I2).Element.MyPile.Li(SP(I2).Element.MyPile.Li.Count - 1).Lf
                siViewLateral.Add(Pycv)
            Next


            Dim iGrp As Integer
            For iGrp = 0 To F.Piles.Count - 1
                ' Each call appends this stage's four group factors to the pile's results, one
                ' entry per list per stage.
                F.Piles(iGrp).Element.MyRes.Px_Group.Pred.Add(Predxx(iGrp).Pred(iST))
                F.Piles(iGrp).Element.MyRes.Py_Group.Pred.Add(Predyy(iGrp).Pred(iST))
                F.Piles(iGrp).Element.MyRes.Pz_Group.Pred.Add(PRedAxial(iGrp).Pred(iST))
                F.Piles(iGrp).Element.MyRes.Pz_Bearing_Group.Pred.Add(PRedAxialBearing(iGrp).Pred(iST))
            Next


            'Pile Group Analysis-----------------------------
            Dim P As New PileSlabAnalysis.SlabPileModel
            Dim PDistX As New List(Of Single)
            Dim PDistY As New List(Of Single)
            Dim i5 As Integer
            ' Plan positions are taken in F.Piles order, the same order used to fill
            ' siViewLateral, so the two lists stay paired by index.
            For i5 = 0 To F.Piles.Count - 1
                PDistX.Add(F.Piles(i5).Element.X)
                PDistY.Add(F.Piles(i5).Element.Y)
            Next
            Dim ECF As Double
            ' ECF converts the concrete modulus into model units; English units use 1 / ConvDX
            ' squared.
            If MOD_3D_Project.GeneralInfo.UnitSystem = eUnitSystem.English Then
                ECF = 1 / MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Else
                ECF = MOD_3D_Project.GeneralInfo.ConvE
            End If
            ' Pfs is the larger of the first case's F_LV and F_LP; when IsActive6 is set, it is
            ' the larger of the live and dead load maximums instead.
            Dim Pfs As Double = Math.Max(PCSs.Cases(0).F_LV, PCSs.Cases(0).F_LP)
            If PCSs.IsActive6 = True Then
                Pfs = Math.Max(PCSs.Cases(0).FS_LiveLoad.ValMax, PCSs.Cases(0).FS_DeadLoad.ValMax)
            End If
            ' When loads drive the loading mode, each footing load is recalculated for all stages
            ' before any load is passed to the cap.
            If F.LoadType = LoadingModeType.DetermineFromLoads Then
                For Each LL In F.MyLoads
                    LL.CalculateAllLoadsAllStages(DS)
                Next
            End If

            Dim SFQ As Double = 1
            Dim SFX As Double = 1
            Dim SFY As Double = 1
            ' SFQ, SFX and SFY start at 1 and go to GetPositiveLoadingDirections before the area
            ' and line load passes use them.
            Call F.GetPositiveLoadingDirections(iST, DS, SFY, SFQ, SFX)
            Call PassPointLoadsToPileCapGroup(F, iST, P, Pfs)
            Call PassAreaLoadsToPileCapGroup(F, iST, P, PCSs, DS, SFY)
            Call PassLineLoadsToPileCapGroup(F, iST, P, PCSs, SFQ, SFX, SFY)
            If F.UseSideWalls = True Then
                Call PassSideWallLoadsToPileCapGroup(F, iST, DS, P, DS.Stages(iST).WaveSettings.FootingIncludeUplift)
            End If
            If RSI <> 0 Or Tlft <> 0 Or PLFT <> 0 Then
                Call PassearthquakeLoadsToPileCapGroup(F, P, RSI, Tlft, PLFT)
            End If

            Dim PTSX() As Double
            Dim PTSY() As Double
            Call F.GeneratePathPTS(PTSX, PTSY, True, False)
            Dim popPathX As New List(Of MeshNode)
            Dim I6 As Integer
            For I6 = 0 To PTSX.GetUpperBound(0)
                ' The outline points are added in reverse order with zero end coordinates, which
                ' reverses the direction in which the slab boundary is walked.
                popPathX.Add(New MeshNode(0, PTSX(PTSX.GetUpperBound(0) - I6), PTSY(PTSX.GetUpperBound(0) - I6), 0))
            Next

            Dim GMSHdir As String = GMSHdirectory

            'define slab and piles
            P.slab.RaftAnalysisEnabled = True
            ' The modulus is scaled by ECF. The per-pile lateral models and plan positions built
            ' above are handed over here together with the cap geometry.
            P.DefineSlabandPiles(GMSHdir, popPathX, F.Thickness, (ECF * ModMain.Concrete(F.ConcMatIndex).E), ModMain.Concrete(F.ConcMatIndex).v, ModMain.Concrete(F.ConcMatIndex).g, siViewLateral, PDistX, PDistY, F.IgnorePileCapWeight, F.CenterX, F.CenterY, F.BaseElevation, F.THETA)
            ' The soil medium uses the boring at the footing's centre X, not the per-pile borings.
            P.defineSoilMedium(DS.BoringAtX(F.CenterX, iST, MySoils), DS.ProjectInfo, MySoils, F)
            'assign boring based on the middle section
            P.slab.RaftEnabled = F.TreatAsPileRaft
            'mesh

            Call P.GenerateMesh(GMSHdir)
            ' Post-processing for the slab and soil follows GenerateMesh because it works on the
            ' meshed model.
            Call P.AddSlabPostProcessing(F, popPathX, iST)
            Call P.AddSoilPostProcessing(F.DeformModels, iST)

            'record tcl model
            Dim OPENdirTemp As String = OpenSeesDIR
            ' The tcl model is written last under the name PilegroupAnalysis, using this stage's
            ' pile springs, deformation models and lateral assumptions.
            Call P.recordTclModel(OPENdirTemp, "PilegroupAnalysis", SP, iST, F.PileSprings(iST), F.DeformModels(iST), F.TreatAsPileRaft, PCSs.Cases(0).F_RES, DS.Stages(iST).GeneralInfo.LateralAssume)

        End Sub

    End Class
End Module
