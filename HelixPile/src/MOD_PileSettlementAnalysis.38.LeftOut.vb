' Builds the per-pile analysis settings for a footing's pile group, then assembles one stage's
' pile-cap slab and pile models and writes them as an OpenSees Tcl model.
' SetPileGroupHelicalAssumptionsListForFTstage returns one settings object per pile, and
' PerformPYAnalysisPilegroup reads that list by index together with the per-pile reduction series,
' so HA, SP, MyAxLoads and the reduction arrays must follow the order of F.Piles. For each pile
' the group reduction factors scale the axial and bearing springs and the lateral p-y factors, and
' the soil model comes from the boring under the pile's ground intersection. The cap then receives
' point, area, line, side-wall and earthquake loads, its outline mesh, its material and, for pile
' rafts, soil springs. After that the Tcl model is created and the mobilized base stresses are
' computed.
Imports DevExpress.XtraPrinting.Native
Imports System.Math
Imports CBIOS4NET
Imports HelixPile.HelicalPileResults
Imports OpenSees

Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator
        ' Footing.LoadingMode 1: the loads of each group at their own points, recalculated for
        ' all stages (systematicFEMmodel3D.enumLoading), under the names these routines use.
        Private Enum LoadMode
            ''' <summary>
            ''' PerformPYAnalysisPilegroup compares F.LoadType with this value to decide whether
            ''' every load group of the footing is recalculated for all stages before loads reach
            ''' the cap.
            ''' </summary>
            ASPEC_Loads = systematicFEMmodel3D.enumLoading.FullLoading
        End Enum
        Private Enum LoadingModeType
            DetermineFromLoads = systematicFEMmodel3D.enumLoading.FullLoading
        End Enum


        ''' <summary>
        ''' Returns one settings object per entry of F.Piles, in the same order, each starting as a
        ''' copy of stage MyN's GeneralInfo; no piles gives an empty list. Both branches force
        ''' single-load lateral analysis, take head fixity from F.PilesAreFixed, turn settlement
        ''' analysis on and depth analysis off.
        ''' </summary>
        Function SetPileGroupHelicalAssumptionsListForFTstage(ByRef MyN As Integer, ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseProfiles As Boolean) As List(Of Helical_Analysis_Settings)

            Dim hp_list As New List(Of Helical_Analysis_Settings)

            If UseProfiles = True Then
                For i = 0 To F.Piles.Count - 1 Step 1
                    ' The profile is picked from the shared profile list by the pile's
                    ' installation method.
                    Dim pile As PileAnalysisProfile = PileAnalysisProfile.ReturnApplicableAnalysisProfile(F.Piles(i).Element.MyPile.PileInstallMethod, MOD_PIleAnalysisProfile.PileAnalysisProfiles)

                    pile.H.LateralAssume.AnalysisType = MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions.AnalysisType_SingleLoad
                    pile.H.LateralAssume.HeadIsFixedForRotation = F.PilesAreFixed

                    pile.H.LateralAssume.SetDefaultDX(DS.ProjectInfo)
                    pile.H.PerformSettlementAnalysis = True

                    Dim hp As New Helical_Analysis_Settings(DS.ProjectInfo)
                    Dim hpBase = DS.Stages(MyN).GeneralInfo
                    hpBase.CopyTo(hp)
                    ' These settings follow CopyTo so they replace whatever the stage settings
                    ' held.
                    hp.LateralAssume.AnalysisType = MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions.AnalysisType_SingleLoad
                    hp.LateralAssume.HeadIsFixedForRotation = F.PilesAreFixed


                    hp.PerformSettlementAnalysis = True
                    hp.PerformDepthAnalysis = False
                    ' Only these profile fields carry over to hp; DFRC is taken only when the
                    ' profile value is positive, so a profile DFRC of 0 keeps the stage value.
                    hp.BearingCapacityFormulation = pile.H.BearingCapacityFormulation
                    hp.Shaft_Friction_Method = pile.H.Shaft_Friction_Method
                    hp.MyTB.Adhesion_Mode = pile.H.MyTB.Adhesion_Mode
                    If pile.H.DFRC > 0 Then hp.DFRC = pile.H.DFRC

                    hp_list.Add(hp)
                Next
            Else

                ' Without profiles every pile gets identical stage-based settings.
                For i = 0 To F.Piles.Count - 1 Step 1


                    Dim hp As New Helical_Analysis_Settings(DS.ProjectInfo)
                    DS.Stages(MyN).GeneralInfo.CopyTo(hp)
                    hp.LateralAssume.AnalysisType = MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions.AnalysisType_SingleLoad
                    hp.LateralAssume.HeadIsFixedForRotation = F.PilesAreFixed
                    hp.PerformSettlementAnalysis = True
                    hp.PerformDepthAnalysis = False

                    hp_list.Add(hp)
                Next

            End If

            Return hp_list

        End Function
        ''' <summary>
        ''' Works on stage iST only; index i of SP, HA, MyAxLoads, Pred, PRedAxial,
        ''' PRedAxialBearing, Predxx and Predyy must refer to the same pile as F.Piles(i). Each
        ''' reduction series is indexed by stage, so its Pred list needs an entry at iST.
        ''' </summary>
        Sub PerformPYAnalysisPilegroup(ByRef F As FootingModule.Footing, ByRef iST As Integer, ByRef LatAnalysisType As Integer, ByVal OptRecalcCap As Boolean, ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As List(Of FootingModule.FootingPile), ByRef HA As List(Of Helical_Analysis_Settings), ByRef MyAxLoads As List(Of LoadGroup), ByRef MyLoadsTrap As List(Of SummaryTableBuilder.LoadCalculator), ByRef Pred() As LoadAnalysis.LoadSeries, ByRef PRedAxial() As LoadAnalysis.LoadSeries, ByRef PRedAxialBearing() As LoadAnalysis.LoadSeries, ByRef Predxx() As LoadAnalysis.LoadSeries, ByRef Predyy() As LoadAnalysis.LoadSeries, ByRef PYraftC As PYresponse, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempFTC As FootingSettlementCalculator, ByRef DQ As Double, ByRef OptUseBearingLimit As Boolean, ByRef LoadMethod As Integer, ByRef qExpCorrectionMethod As Integer, ByRef P3 As CountryLookup.ProjectModel)

            Dim Pile As New List(Of PileAnalysisModule2.PileModel)

            Dim Eqx_temp, Eqy_temp, EQZ_temp As Double
            Dim MyCode1 As SoilCodeDefaults.SoilCodeSet = New SoilCodeDefaults.SoilCodeSet
            ' The code set is reset and then filled with the stage's user code, and the three
            ' earthquake coefficients are read from it.
            Reset_SoilCode(MyCode1)

            DS.Return_TempUserCode(iST, DS.Return_UserCodeIndex, MyCode1)

            Eqx_temp = DS.Return_EQx(iST, MyCode1)
            Eqy_temp = DS.Return_EQy(iST, MyCode1)
            EQZ_temp = DS.Return_EQz(iST, MyCode1)

            'flag for pile raft
            If F.TreatAsPileRaft = True Then Call SetFreeLengthForInternalPilesAuto(iST, F, DS, MySoils, PRedAxial, P3)

            For i = 0 To F.Piles.Count - 1

                ' Lateral p-y factors for stage iST are applied to HA(i) using the pile's
                ' reduction series and length.
                Call AdjustPYfactorsForLatAnalysis(Pred(i).Pred, HA(i), iST, SP(i).Element.MyPile.GetLength())


                Dim x As Double = SP(i).Element.MyPile.X
                ' The ground intersection replaces the plan X, so a battered pile takes its boring
                ' and water level where it enters the soil.
                Dim Locj As Point = SP(i).Element.MyPile.PileSurfaceIntersect(iST, DS)
                x = Locj.X


                Dim Bor As BoringHelpers.Boring = DS.BoringAtX(x, iST, MySoils)


                Dim myind As Integer = SP(i).Element.MyPile.Index

                ' Non-helical piles use HelicalAnchors(0) when properties are added below.
                If SP(i).Element.MyPile.IsHelical = False Then myind = 0

                ' Springs are rebuilt for this stage first, so the scaling below acts on fresh
                ' curves rather than compounding on an earlier call.
                Call SetPileAxialPYspringsForOpenSees(iST, MyAxLoads(i), DS, SP(i).Element.MyPile, HA(i), SP(i).Element.MyRes, True)

                ' With IsYreduction the group factor is applied as its reciprocal through the
                ' third argument, otherwise directly through the second; a factor of 0.8 gives
                ' 1.25 in the first case and 0.8 in the second.
                If PRedAxial(i).IsYreduction = True Then

                    Call AdjustStressPointAxialPY(SP(i).Element.MyRes.StressPoints(iST), 1.0, 1 / PRedAxial(i).Pred(iST), 0)

                Else


                    Call AdjustStressPointAxialPY(SP(i).Element.MyRes.StressPoints(iST), PRedAxial(i).Pred(iST), 1.0, 0)

                End If
                If SP(i).Element.MyRes.MyPlates IsNot Nothing Then


                    ' Each helix plate has both its compression and tension curves scaled by the
                    ' bearing factor; the tip plate below gets only its compression curve.
                    For j = 0 To SP(i).Element.MyRes.MyPlates.GetUpperBound(0) Step 1
                        If PRedAxialBearing(i).IsYreduction = True Then

                            Call AdjustPYresponseByFactors(SP(i).Element.MyRes.MyPlates(j).MyPY(iST), 1.0, 1 / PRedAxialBearing(i).Pred(iST), 0)

                            Call AdjustPYresponseByFactors(SP(i).Element.MyRes.MyPlates(j).MyPYtension(iST), 1.0, 1 / PRedAxialBearing(i).Pred(iST), 0)

                        Else

                            Call AdjustPYresponseByFactors(SP(i).Element.MyRes.MyPlates(j).MyPY(iST), PRedAxialBearing(i).Pred(iST), 1.0, 0)

                            Call AdjustPYresponseByFactors(SP(i).Element.MyRes.MyPlates(j).MyPYtension(iST), PRedAxialBearing(i).Pred(iST), 1.0, 0)

                        End If


                    Next

                End If

                If PRedAxialBearing(i).IsYreduction = True Then

                    Call AdjustPYresponseByFactors(SP(i).Element.MyRes.MyTipPlate.MyPY(iST), 1.0, 1 / PRedAxialBearing(i).Pred(iST), 0)

                Else

                    Call AdjustPYresponseByFactors(SP(i).Element.MyRes.MyTipPlate.MyPY(iST), PRedAxialBearing(i).Pred(iST), 1.0, 0)

                End If

                'FOR BATTER PILES
                Dim MyP As New PileAnalysisModule2.PileModel
                ' LAN1 serves the x direction and LAN2 the y direction; both are copies, so the
                ' direction-specific factors leave HA(i).LateralAssume unchanged.
                Dim LAN1 As New LateralPileAnalysisAssumptions, LAN2 As New LateralPileAnalysisAssumptions

                HA(i).LateralAssume.Copy(LAN1)
                HA(i).LateralAssume.Copy(LAN2)

                ' A nonzero plan angle blends the x and y reduction series per stage; the blend
                ' swaps them fully at 90 and 270 degrees and restores them at 0, 180 and 360.
                If SP(i).Element.AnglePlan <> 0.0 Then
                    Dim Predxxp As New List(Of Double), Predyyp As New List(Of Double)

                    Dim ANGXY As Double = Abs(SP(i).Element.AnglePlan)
                    Dim ltemp As Double
                    ' Example at 45 degrees: ltemp = 0.5, so with xx = 0.6 and yy = 0.8 both
                    ' blended values are 0.7.
                    If ANGXY <= 90.0 Then
                        ltemp = ANGXY / 90.0
                        For j = 0 To Predxx(i).Pred.Count - 1
                            Predxxp.Add(Predxx(i).Pred(j) + ltemp * (Predyy(i).Pred(j) - Predxx(i).Pred(j)))
                            Predyyp.Add(Predyy(i).Pred(j) + ltemp * (Predxx(i).Pred(j) - Predyy(i).Pred(j)))
                        Next
                    ElseIf ANGXY <= 180.0 Then
                        ' Here the series start swapped at 90 degrees and return to the original
                        ' order at 180; at 135 degrees, ltemp = 0.5 again gives the average in
                        ' both.
                        ltemp = (ANGXY - 90.0) / 90.0
                        For j = 0 To Predxx(i).Pred.Count - 1
                            Predxxp.Add(Predyy(i).Pred(j) + ltemp * (Predxx(i).Pred(j) - Predyy(i).Pred(j)))
                            Predyyp.Add(Predxx(i).Pred(j) + ltemp * (Predyy(i).Pred(j) - Predxx(i).Pred(j)))
                        Next
                    ElseIf ANGXY <= 270.0 Then
                        ltemp = (ANGXY - 180.0) / 90.0
                        For j = 0 To Predxx(i).Pred.Count - 1
                            Predxxp.Add(Predxx(i).Pred(j) + ltemp * (Predyy(i).Pred(j) - Predxx(i).Pred(j)))
                            Predyyp.Add(Predyy(i).Pred(j) + ltemp * (Predxx(i).Pred(j) - Predyy(i).Pred(j)))
                        Next

                    ElseIf ANGXY <= 360.0 Then
                        ltemp = (ANGXY - 270.0) / 90.0
                        For j = 0 To Predxx(i).Pred.Count - 1
                            Predxxp.Add(Predyy(i).Pred(j) + ltemp * (Predxx(i).Pred(j) - Predyy(i).Pred(j)))
                            Predyyp.Add(Predxx(i).Pred(j) + ltemp * (Predyy(i).Pred(j) - Predxx(i).Pred(j)))
                        Next
                    End If

                    AdjustPYfactorsForLatAnalysisXY(Predxxp, LAN1, iST, SP(i).Element.MyPile.GetLength)
                    AdjustPYfactorsForLatAnalysisXY(Predyyp, LAN2, iST, SP(i).Element.MyPile.GetLength)

                    MyP.inputGeneral(LAN1, LAN2, 0)

                Else

                    AdjustPYfactorsForLatAnalysisXY(Predxx(i).Pred, LAN1, iST, SP(i).Element.MyPile.GetLength)
                    AdjustPYfactorsForLatAnalysisXY(Predyy(i).Pred, LAN2, iST, SP(i).Element.MyPile.GetLength)

                    MyP.inputGeneral(LAN1, LAN2, 0)

                End If

                Dim wt As Double

                Dim INDWAt As Integer
                ' Water elevation is taken at the pile's ground-intersection x.
                wt = MODwater.Water_EL(iST, x, DS, INDWAt)

                MyP.addWaterTable(wt, DS.Water.Height, DS.ProjectInfo)

                ' Boring layers are 1-based; each layer spans from its own elevation down to the
                ' next layer's, and the last one is given a bottom of -100000 to stand for no
                ' lower bound.
                For k = 1 To Bor.Nlayers
                    Dim E1, E2 As Single
                    E1 = Bor.EL(k)
                    If k = Bor.Nlayers Then
                        E2 = -100000.0
                    Else
                        E2 = Bor.EL(k + 1)
                    End If

                    MyP.addSoilLayer(MySoils(Bor.Layers(k).SoilTypeIndex), E1, E2)

                Next
                ' The correction is referenced to the top elevation of the boring, EL(1).
                If HA(i).LateralAssume.IgnoreGeorgiadisCorrect = False Then
                    MyP.ImplementGeorgiadisCorrection(Bor.EL(1))
                End If
                MyP.addPileProperties(ModMain.HelicalAnchors(myind), SP(i).Element.MyPile, SP(i).Element.MyRes)
                MyP.addPointDynamicLoads(MyAxLoads(i), iST)

                ' Prestress is read from F.Piles(i) while the other data comes from SP(i), so both
                ' lists must hold the same pile at each index.
                MyP.addPrestress(F.Piles.Item(i).Element.MyPile.IsPrestressed(iST), F.Piles.Item(i).Element.MyPile.Prestress(iST), F.Piles.Item(i).Element.MyPile.Lfree)

                ' Trapezoid loads are optional; a missing list, a shorter list or a Nothing entry
                ' skips them for that pile.
                If MyLoadsTrap IsNot Nothing Then

                    If MyLoadsTrap.Count > i AndAlso MyLoadsTrap(i) IsNot Nothing Then

                        Call MyP.addTrapezoidLoads(MyLoadsTrap(i), iST)

                    End If

                End If

                Pile.Add(MyP)
            Next


            ' Each call appends one value per pile at iST, so these group lists grow by one entry
            ' per analysed stage, in call order.
            For i = 0 To F.Piles.Count - 1

                'response lists to hold pile results for subsequent raft analysis
                F.Piles(i).Element.MyRes.Px_Group.Pred.Add(Predxx(i).Pred(iST))
                F.Piles(i).Element.MyRes.Py_Group.Pred.Add(Predyy(i).Pred(iST))

                F.Piles(i).Element.MyRes.Pz_Group.Pred.Add(PRedAxial(i).Pred(iST))
                F.Piles(i).Element.MyRes.Pz_Bearing_Group.Pred.Add(PRedAxialBearing(i).Pred(iST))

            Next

            Dim pg As New PileSlabAnalysis.SlabPileModel

            ' Pile positions here are the elements' plan X and Y, not the ground-intersection
            ' points used for soil lookup.
            Dim xv As New List(Of Single), xy As New List(Of Single)

            For ii = 0 To F.Piles.Count - 1
                xv.Add(F.Piles(ii).Element.X)
                xy.Add(F.Piles(ii).Element.Y)
            Next


            ' EX converts the modulus for the slab: SI systems use 1 / ConvDX^2, other systems use
            ' ConvE.
            Dim EX As Double
            If MOD_3D_Project.GeneralInfo.UnitSystem = Units.SI Or MOD_3D_Project.GeneralInfo.UnitSystem = Units.SItm Or MOD_3D_Project.GeneralInfo.UnitSystem = Units.SIcm Then
                EX = 1.0 / (MOD_3D_Project.GeneralInfo.ConvDX() ^ 2)
            Else
                EX = MOD_3D_Project.GeneralInfo.ConvE()
            End If

            If F.LoadType = LoadMode.ASPEC_Loads Then
                For Each GROUP In F.MyLoads
                    Call GROUP.CalculateAllLoadsAllStages(DS)

                Next

            End If

            Dim PL, PM, PS As Double

            PL = 1.0
            PM = 1.0
            PS = 1.0

            ' PS, PL and PM start at 1 and are overwritten by GetPositiveLoadingDirections for
            ' this stage.
            Call F.GetPositiveLoadingDirections(iST, DS, PS, PL, PM)

            ' The larger of the first case's two factors is used, e.g. F_LV = 1.6 and F_LP = 1.2
            ' give 1.6; with IsActive6 the live and dead ValMax values are used instead.
            Dim LoadFactorMax As Double = Max(MyCode1.Cases(0).F_LV, MyCode1.Cases(0).F_LP)
            If MyCode1.IsActive6 Then
                LoadFactorMax = Max(MyCode1.Cases(0).FS_LiveLoad.ValMax, MyCode1.Cases(0).FS_DeadLoad.ValMax)
            End If
            Call PassPointLoadsToPileCapGroup(F, iST, pg, LoadFactorMax)

            Call PassAreaLoadsToPileCapGroup(F, iST, pg, MyCode1, DS, PS)

            Call PassLineLoadsToPileCapGroup(F, iST, pg, MyCode1, PL, PM, PS)

            ' Clearing F.SlabSprings here keeps springs from an earlier call out of ALLSPRINGS
            ' below.
            F.SlabSprings.Clear()
            Dim SKIP_UPLIFT_FOR_SIDEWALL As Boolean = DS.Stages(iST).WaveSettings.FootingIncludeUplift
            If F.UseSideWalls = True Then Call PassSideWallLoadsToPileCapGroup(F, iST, DS, pg, SKIP_UPLIFT_FOR_SIDEWALL)
            If F.UseSideWalls = True Then Call PassSideWallSoilPointLoadsPileCapGroup(F, iST, pg)
            If F.UseSideWalls = True Then Call PassSideWallSoilspringsPileCapGroup(F, iST, P3.Sleeves, pg, DS.GetNumberOfStages())
            ' Earthquake loads are passed only when at least one coefficient is nonzero.
            If Eqx_temp <> 0 Or Eqy_temp <> 0 Or EQZ_temp <> 0 Then Call PassearthquakeLoadsToPileCapGroup(F, pg, Eqx_temp, Eqy_temp, EQZ_temp)

            'call GeneratePathPTS Always, to remove the corners.
            Dim PTSX() As Double, PTSY() As Double
            F.GeneratePathPTS(PTSX, PTSY, True, False)
            Dim MND As New List(Of MeshNode)
            For i = 0 To PTSX.GetUpperBound(0)
                ' The path points are added in reverse order, so the node list runs opposite to
                ' the generated outline, with id 0 and z 0 for every node.
                MND.Add(New MeshNode(0, PTSX(PTSX.GetUpperBound(0) - i), PTSY(PTSX.GetUpperBound(0) - i), 0))
            Next

            ' Restraint springs go into the slab model here and are also included in ALLSPRINGS
            ' for the Tcl model.
            For i = 0 To F.RestrainSlabSprings.Count - 1
                pg.slab.Springs.Add(F.RestrainSlabSprings(i))
            Next

            Dim gmsh1 As String = GMSHdirectory

            Dim Esteel As Double
            Dim Usteel As Double
            Dim gsteel As Double
            Esteel = ModMain.Concrete(F.ConcMatIndex).E()
            Usteel = ModMain.Concrete(F.ConcMatIndex).v()
            gsteel = ModMain.Concrete(F.ConcMatIndex).g()


            ' Concrete properties are the default; MaterialType 1 switches to the steel material.
            If F.MaterialType = 1 Then
                Esteel = ModMain.Steel(F.SteelMatIndex).E()
                Usteel = ModMain.Steel(F.SteelMatIndex).v()
                gsteel = ModMain.Steel(F.SteelMatIndex).g()
            End If
            ' The cap modulus is scaled by EX; Poisson's ratio and g are passed unscaled.
            pg.DefineSlabandPiles(gmsh1, MND, F.Thickness, F.CenterX, F.CenterY, F.BaseElevation, EX * Esteel, Usteel, gsteel, Pile, xv, xy, F.IgnorePileCapWeight, F.RigidPerimeterConnection, F.THETA)
            Call pg.AddSlabPostProcessing(F, MND, iST)
            ' Dynamic post-processing is added only when the stage's lateral analysis type is
            ' dynamic, using its DYN_N value.
            If DS.Stages(iST).GeneralInfo.LateralAssume.AnalysisType = MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions.AnalysisType_Dynamic Then Call pg.AddSlabPostProcessingdyn(F, MND, iST, DS.Stages(iST).GeneralInfo.LateralAssume.DYN_N)

            If F.TreatAsPileRaft = True Then
                ' Method 0 uses a single lateral stiffness taken at the footing centre with
                ' PYraftC; method 1 sets properties at each point; any other value adds no raft
                ' soil springs.
                Select Case F.PileRaftSoilSpringMethod

                    Case 0
                        Dim KK As Double = tempFTC.SetLateralK(F, iST, F.CenterX, F.CenterY, MySoils, DS)
                        Call pg.addraftproperties(PYraftC, F, KK)
                    Case 1
                        Try
                            Call pg.addraftpropertiesAtEachPT(tempFTC, F, MySoils, 0.0, DQ, DS, OptUseBearingLimit, LoadMethod, qExpCorrectionMethod, iST)
                        Catch exc As Exception
                            ' A failure is only shown in a message box, and the model is still
                            ' written below.
                            MsgBox(exc.ToString)
                        End Try


                End Select

            End If

            Dim BASEDIRT As String = OpenSeesDIR
            Dim ALLSPRINGS As New List(Of slabSpring)
            ALLSPRINGS.AddRange(F.SlabSprings)
            ALLSPRINGS.AddRange(F.RestrainSlabSprings)

            ' The model is written to the OpenSees directory as "PilegroupAnalysis", using stage
            ' iST's pile springs, every slab spring and the first case's F_RES.
            pg.CreateTclModel(BASEDIRT, "PilegroupAnalysis", SP, iST, F.PileSprings(iST), F.PileSpringGroups(iST), ALLSPRINGS, F.TreatAsPileRaft, MyCode1.Cases(0).F_RES, DS.Stages(iST).GeneralInfo.LateralAssume)
            ' Mobilized base stresses are computed from the slab springs after the model is
            ' written.
            Call DeepCalculatorSimple.CalculateMobilizedSoilStressesFromSlabSpringsForFootingBase(F, iST)
        End Sub


    End Class


End Module
