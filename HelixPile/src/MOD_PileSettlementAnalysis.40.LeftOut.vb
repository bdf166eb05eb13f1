' Builds a pile-group model under a footing cap for one stage and hands it to a writer that
' produces an OpenSees Tcl model. PerformPYAnalysisPilegroupLORNETIA walks the piles by one shared
' index, so F.Piles, SP, HA, MyAxLoads, MyLoadsTrap and the Pred, PRedAxial, PRedAxialBearing,
' Predxx and Predyy arrays must line up pile by pile. For each pile it scales the axial and
' bearing spring curves by stage group factors and turns the lateral factors into the pile's plan
' orientation. It then fills a PileModel with soil layers, water, properties and loads. Next it
' replaces F.SoilProfile with a new slab-pile model and passes in the cap loads, the cap outline,
' the material stiffness and the raft springs, and only then writes the model. The two interaction
' functions give one lateral group factor per stage for a single pile, or 1 when the footing is
' inactive or the group mode is 1.
Imports Clipper2Lib
Imports Microsoft.Office.Interop.Word
Imports netDxf
Imports netDxf.Header
Imports OpenTK.Graphics.OpenGL
Imports SAP2000v1
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports System.Security.Claims
Imports System.Text.Json.Serialization
Imports System.Windows.Forms.AxHost
Imports ZedGraph

Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator
        ''' <summary>
        ''' Everything here is built for the single stage iST. Stage-dependent values are read at
        ''' index iST, and this stage's group factors are appended to each pile's result lists, so
        ''' callers run this once per stage.
        ''' </summary>
        Public Sub PerformPYAnalysisPilegroupLORNETIA(ByRef F As FootingModule.Footing,
                                                 ByRef filename As String, ByRef iST As Integer,
                                                 ByRef bentid As NodeLORNETIA, ByRef LatAnalysisType As Integer, OptRecalcCap As Boolean,
                                                 ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As List(Of FootingModule.FootingPile),
                                                 ByRef HA As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings),
                                                 ByRef MyAxLoads As List(Of Loads.LoadGroup),
                                                 ByRef MyLoadsTrap As List(Of SummaryTableBuilder.LoadCalculator),
                                                 ByRef Pred() As LoadAnalysis.LoadSeries, ByRef PRedAxial() As LoadAnalysis.LoadSeries, ByRef PRedAxialBearing() As LoadAnalysis.LoadSeries,
                                                 ByRef Predxx() As LoadAnalysis.LoadSeries, ByRef Predyy() As LoadAnalysis.LoadSeries,
                                                 ByRef PYraftC As MOD_HelicalPileResults.PYresponse,
                                                 ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                 ByRef tempFTC As MOD_FootingSettlements.FootingSettlementCalculator, ByRef DQ As Double, ByRef OptUseBearingLimit As Boolean, ByRef LoadMethod As Integer, ByRef qExpCorrectionMethod As Integer, ByRef foundationid As Integer,
                                                 ByRef NodeIndex As Integer,
                                                 ByRef ElementIndex As Integer,
                                                 ByRef sectionIndex As Integer,
                                                 ByRef materialIndex As Integer,
                                                 ByRef P3 As CountryLookup.ProjectModel)

            ' Holds one PileModel per pile in F.Piles order. This order must match LocalX and
            ' LocalY built later, since all three go to DefineSlabandPiles together.
            Dim Mypiles As New List(Of PileAnalysisModule2.PileModel)

            ' With more than one pile, every pile is flagged IsNotRedundant; a single pile keeps
            ' whatever flag it already had.
            If F.Piles.Count > 1 Then

                For iP As Integer = 0 To F.Piles.Count - 1
                    F.Piles(iP).Element.MyPile.IsNotRedundant = True
                Next

            End If

            ' This stage's seismic coefficients come from the user code set chosen through DS.
            ' EqCode is reset first so that values left from an earlier use do not leak in. EqCode
            ' is reused below for the live-load limit and for F_RES.
            Dim eqX As Double, eqY As Double, eqZ As Double  'user seismic codes
            Dim EqCode As New SoilCodeDefaults.SoilCodeSet
            SoilCodeDefaults.Reset_SoilCode(EqCode)
            DS.Return_TempUserCode(iST, DS.Return_UserCodeIndex, EqCode)
            eqX = DS.Return_EQx(iST, EqCode)
            eqY = DS.Return_EQy(iST, EqCode)
            eqZ = DS.Return_EQz(iST, EqCode)

            ' For a pile raft, the free lengths of the internal piles are set before the per-pile
            ' loop, ahead of any pile data being read into the models.
            If F.TreatAsPileRaft = True Then
                SetFreeLengthForInternalPilesAuto(iST, F, DS, MySoils, PRedAxial, P3)
            End If

            For i As Integer = 0 To F.Piles.Count - 1


                'SET PY FOR HELICAL ANCHORS

                AdjustPYfactorsForLatAnalysis(Pred(i).Pred, HA(i), iST, SP(i).Element.MyPile.GetLength)

                ' XL starts as the pile's X but is replaced by the X where the pile meets the
                ' surface at this stage. The boring and the water elevation are both taken at that
                ' point.
                Dim XL As Double = SP(i).Element.MyPile.X
                Dim pIP As Point = SP(i).Element.MyPile.PileSurfaceIntersect(iST, DS)
                XL = pIP.X
                Dim MyBoring As BoringHelpers.Boring
                MyBoring = DS.BoringAtX(XL, iST, MySoils)
                ' Only helical piles use their own Index. Every other pile uses 0 when its
                ' properties are looked up in ModMain.HelicalAnchors further down.
                Dim anchorIndex As Integer
                anchorIndex = SP(i).Element.MyPile.Index
                If SP(i).Element.MyPile.IsHelical Then
                Else
                    anchorIndex = 0
                End If

                'helical anchor properties
                SetPileAxialPYspringsForOpenSees(iST, MyAxLoads(i), DS, SP(i).Element.MyPile, HA(i), SP(i).Element.MyRes, True)


                ' When IsYreduction is set, the stage factor goes in as its reciprocal through the
                ' second scaling argument and the first stays 1; for example, a factor of 0.8
                ' passes 1.25. Otherwise the factor itself goes in the first argument. Plates and
                ' the tip follow the same rule.
                If PRedAxial(i).IsYreduction Then
                    AdjustStressPointAxialPY(SP(i).Element.MyRes.StressPoints(iST), 1, 1 / PRedAxial(i).Pred(iST), 0)
                Else
                    AdjustStressPointAxialPY(SP(i).Element.MyRes.StressPoints(iST), PRedAxial(i).Pred(iST), 1, 0)
                End If

                ' Both the compression curve MyPY and the tension curve MyPYtension of every plate
                ' get the bearing factor. Piles with no plate array skip this step, while the tip
                ' plate below is scaled in every case.
                If SP(i).Element.MyRes.MyPlates IsNot Nothing Then
                    For ig As Integer = 0 To SP(i).Element.MyRes.MyPlates.GetUpperBound(0)

                        If PRedAxialBearing(i).IsYreduction Then
                            AdjustPYresponseByFactors(SP(i).Element.MyRes.MyPlates(ig).MyPY(iST), 1, 1 / PRedAxialBearing(i).Pred(iST), 0)
                            AdjustPYresponseByFactors(SP(i).Element.MyRes.MyPlates(ig).MyPYtension(iST), 1, 1 / PRedAxialBearing(i).Pred(iST), 0)
                        Else
                            AdjustPYresponseByFactors(SP(i).Element.MyRes.MyPlates(ig).MyPY(iST), PRedAxialBearing(i).Pred(iST), 1, 0)
                            AdjustPYresponseByFactors(SP(i).Element.MyRes.MyPlates(ig).MyPYtension(iST), PRedAxialBearing(i).Pred(iST), 1, 0)
                        End If

                    Next
                End If

                If PRedAxialBearing(i).IsYreduction Then
                    AdjustPYresponseByFactors(SP(i).Element.MyRes.MyTipPlate.MyPY(iST), 1, 1 / PRedAxialBearing(i).Pred(iST), 0)
                Else
                    AdjustPYresponseByFactors(SP(i).Element.MyRes.MyTipPlate.MyPY(iST), PRedAxialBearing(i).Pred(iST), 1, 0)
                End If

                Dim myPyPile As New PileAnalysisModule2.PileModel

                ' The X and Y directions get separate option objects filled from
                ' HA(i).LateralAssume, so each can take its own factors before both go to
                ' inputGeneral.
                Dim MyLatAnalysisOptionsPX As New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
                Dim MyLatAnalysisOptionsPY As New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
                HA(i).LateralAssume.Copy(MyLatAnalysisOptionsPX)
                HA(i).LateralAssume.Copy(MyLatAnalysisOptionsPY)

                ' A pile with no plan rotation uses its X and Y factor lists as given.
                If SP(i).Element.AnglePlan = 0 Then

                    AdjustPYfactorsForLatAnalysisXY(Predxx(i).Pred, MyLatAnalysisOptionsPX, iST, SP(i).Element.MyPile.GetLength)
                    AdjustPYfactorsForLatAnalysisXY(Predyy(i).Pred, MyLatAnalysisOptionsPY, iST, SP(i).Element.MyPile.GetLength)
                    myPyPile.inputGeneral(MyLatAnalysisOptionsPX, MyLatAnalysisOptionsPY, LatAnalysisType)

                Else

                    Dim MyPredxxList As New List(Of Double)
                    Dim MyPredyyList As New List(Of Double)
                    ' For a rotated pile, the X and Y factor lists are blended point by point by
                    ' the absolute plan angle. Within each 90-degree quadrant the blend is linear,
                    ' so the lists are fully swapped at 90 and 270 and back in place at 180 and
                    ' 360. Predyy must have at least as many points as Predxx.
                    Dim AngRot As Double = Math.Abs(SP(i).Element.AnglePlan())

                    If AngRot <= 90 Then
                        ' Example at 30 degrees with an X factor of 0.9 and a Y factor of 0.6:
                        ' fact is 1/3, so the new X factor is 0.9 + (0.6 - 0.9)/3 = 0.8 and the
                        ' new Y factor is 0.6 + (0.9 - 0.6)/3 = 0.7.
                        Dim fact As Double = AngRot / 90

                        For np As Integer = 0 To Predxx(i).Pred.Count - 1
                            MyPredxxList.Add(Predxx(i).Pred(np) + fact * (Predyy(i).Pred(np) - Predxx(i).Pred(np)))
                            MyPredyyList.Add(Predyy(i).Pred(np) + fact * (Predxx(i).Pred(np) - Predyy(i).Pred(np)))
                        Next

                    ElseIf AngRot <= 180 Then
                        ' From 90 to 180 degrees the blend starts from the swapped lists and moves
                        ' back toward the originals. At 135 degrees fact is 0.5, so both
                        ' directions get 0.75 in the 0.9 and 0.6 example.
                        Dim fact As Double = (AngRot - 90) / 90

                        For np As Integer = 0 To Predxx(i).Pred.Count - 1
                            MyPredxxList.Add(Predyy(i).Pred(np) + fact * (Predxx(i).Pred(np) - Predyy(i).Pred(np)))
                            MyPredyyList.Add(Predxx(i).Pred(np) + fact * (Predyy(i).Pred(np) - Predxx(i).Pred(np)))
                        Next

                    ElseIf AngRot <= 270 Then
                        ' From 180 to 270 degrees the first-quadrant pattern repeats, because a
                        ' half turn leaves the X and Y axes aligned as at 0.
                        Dim fact As Double = (AngRot - 180) / 90

                        For np As Integer = 0 To Predxx(i).Pred.Count - 1
                            MyPredxxList.Add(Predxx(i).Pred(np) + fact * (Predyy(i).Pred(np) - Predxx(i).Pred(np)))
                            MyPredyyList.Add(Predyy(i).Pred(np) + fact * (Predxx(i).Pred(np) - Predyy(i).Pred(np)))
                        Next

                    ElseIf AngRot <= 360 Then
                        ' From 270 to 360 degrees the second-quadrant pattern repeats.
                        Dim fact As Double = (AngRot - 270) / 90

                        For np As Integer = 0 To Predxx(i).Pred.Count - 1
                            MyPredxxList.Add(Predyy(i).Pred(np) + fact * (Predxx(i).Pred(np) - Predyy(i).Pred(np)))
                            MyPredyyList.Add(Predxx(i).Pred(np) + fact * (Predyy(i).Pred(np) - Predxx(i).Pred(np)))
                        Next

                    End If
                    ' In this branch only the new blended lists are handed on; Predxx(i).Pred and
                    ' Predyy(i).Pred are not passed here.
                    AdjustPYfactorsForLatAnalysisXY(MyPredxxList,
                                                    MyLatAnalysisOptionsPX,
                                                    iST,
                                                    SP(i).Element.MyPile.GetLength)
                    AdjustPYfactorsForLatAnalysisXY(MyPredyyList,
                                                    MyLatAnalysisOptionsPY,
                                                    iST,
                                                    SP(i).Element.MyPile.GetLength)
                    myPyPile.inputGeneral(MyLatAnalysisOptionsPX,
                                          MyLatAnalysisOptionsPY,
                                          LatAnalysisType)

                End If
                Dim WT As Double
                Dim sw As Integer
                ' The water elevation is looked up at XL, the same surface-intersect point used
                ' for the boring.
                WT = MODwater.Water_EL(iST, XL, DS, sw)
                myPyPile.addWaterTable(WT, DS.Water.Height, DS.ProjectInfo)
                ' Boring layers are 1-based: layer n spans from EL(n) down to EL(n + 1), and its
                ' soil is picked from MySoils by that layer's SoilTypeIndex.
                For n As Integer = 1 To MyBoring.Nlayers

                    Dim myELz As Single = MyBoring.EL(n)
                    Dim myELb As Single
                    '<----NOTE: The bottom layer's bottom will be automatically set to the bottom of the pile by the pypile class in subsequent calculations

                    If n = MyBoring.Nlayers Then
                        myELb = -100000
                    Else
                        myELb = MyBoring.EL(n + 1)
                    End If
                    myPyPile.addSoilLayer(MySoils(MyBoring.Layers(n).SoilTypeIndex), myELz, myELb)

                Next
                ' Unless the pile's options say to ignore it, the Georgiadis correction is applied
                ' with the top of the first layer as its reference elevation.
                If HA(i).LateralAssume.IgnoreGeorgiadisCorrect = False Then
                    myPyPile.ImplementGeorgiadisCorrection(MyBoring.EL(1))
                End If

                ' The pile gets its properties from the anchor chosen above, then this stage's
                ' point, dynamic and trapezoid loads, and its prestress together with its free
                ' length.
                myPyPile.addPileProperties(ModMain.HelicalAnchors(anchorIndex),
                                           SP(i).Element.MyPile,
                                           SP(i).Element.MyRes)
                myPyPile.addPointLoads(MyAxLoads(i), iST)
                myPyPile.addPointDynamicLoads(MyAxLoads(i), iST)
                ' Prestress is read from F.Piles(i), while the rest of the loop reads SP(i), so
                ' both must hold the same pile at each index.
                myPyPile.addPrestress(F.Piles(i).Element.MyPile.IsPrestressed(iST), F.Piles(i).Element.MyPile.Prestress(iST), F.Piles(i).Element.MyPile.Lfree)
                myPyPile.addTrapezoidLoads(MyLoadsTrap(i), iST)

                Mypiles.Add(myPyPile)
            Next

            'OK store group resistance for each stage


            For i2 As Integer = 0 To F.Piles.Count - 1
                With F.Piles(i2)
                    ' One value per pile is appended for this stage. The group lists therefore
                    ' stay indexed by stage only if the method is called once per stage, in stage
                    ' order.
                    .Element.MyRes.Px_Group.Pred.Add(Predxx(i2).Pred(iST))
                    .Element.MyRes.Py_Group.Pred.Add(Predyy(i2).Pred(iST))
                    .Element.MyRes.Pz_Group.Pred.Add(PRedAxial(i2).Pred(iST))
                    .Element.MyRes.Pz_Bearing_Group.Pred.Add(PRedAxialBearing(i2).Pred(iST))
                End With
            Next

            'PASS INFO TO PILEGROUP


            F.SoilProfile = New PileSlabAnalysis.SlabPileModel

            ' Local coordinates are listed in F.Piles order, matching Mypiles.
            Dim LocalX As New List(Of Single)
            Dim LocalY As New List(Of Single)

            For ij As Integer = 0 To F.Piles.Count - 1
                LocalX.Add(F.Piles(ij).localX)
                LocalY.Add(F.Piles(ij).localY)
            Next

            ' nEl scales the cap modulus. In the three English unit systems it is 1 / ConvDX
            ' squared; in any other system it is ConvE. Only Ec is multiplied by it when the slab
            ' is defined.
            Dim nEl As Double
            If MOD_3D_Project.GeneralInfo.UnitSystem = MOD_3D_Project.Units.English_inkips Or MOD_3D_Project.GeneralInfo.UnitSystem = MOD_3D_Project.Units.English_inlbs Or
                MOD_3D_Project.GeneralInfo.UnitSystem = MOD_3D_Project.Units.English_ftkips Then
                nEl = 1 / (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
            Else
                nEl = MOD_3D_Project.GeneralInfo.ConvE
            End If

            ' The limit passed with the point loads is the larger of case 0's F_LV and F_LP. When
            ' IsActive6 is set, it is instead the larger of the live-load and dead-load ValMax.
            Dim MinLLstress As Double = Math.Max(EqCode.Cases(0).F_LV, EqCode.Cases(0).F_LP)

            If EqCode.IsActive6 Then
                MinLLstress = Math.Max(EqCode.Cases(0).FS_LiveLoad.ValMax, EqCode.Cases(0).FS_DeadLoad.ValMax)
            End If

            ' For LoadType 1, every load group's stage loads are recalculated before any loads are
            ' passed to the cap.
            If F.LoadType = 1 Then
                For Each area As Loads.LoadGroup In F.MyLoads
                    area.CalculateAllLoadsAllStages(DS)
                Next
            End If



            ' The three rotation values start at 1 and go through GetPositiveLoadingDirections
            ' before the area and line loads use them.
            Dim RotLx As Double = 1
            Dim RotLY As Double = 1
            Dim RotLinitial As Double = 1
            F.GetPositiveLoadingDirections(iST, DS, RotLinitial, RotLx, RotLY)

            ' Loads reach F.SoilProfile in this order: point, area and line loads, then the
            ' optional side-wall and earthquake loads.
            PassPointLoadsToPileCapGroup(F,
                                         iST,
                                         F.SoilProfile,
                                         MinLLstress)

            PassAreaLoadsToPileCapGroup(F,
                                        iST,
                                        F.SoilProfile,
                                        EqCode,
                                        DS,
                                        RotLinitial)

            PassLineLoadsToPileCapGroup(F,
                                        iST,
                                        F.SoilProfile,
                                        EqCode,
                                        RotLx,
                                        RotLY,
                                        RotLinitial)


            ' Side-wall loads are added only when UseSideWalls is set, using the uplift option
            ' from this stage's wave settings.
            If F.UseSideWalls Then
                PassSideWallLoadsToPileCapGroup(F,
                                                iST,
                                                DS,
                                                F.SoilProfile,
                                        DS.Stages(iST).WaveSettings.FootingIncludeUplift)

            End If

            ' Earthquake loads are passed when any of the three coefficients is nonzero; when all
            ' three are zero, none are added.
            If eqX <> 0.0 Or eqY <> 0.0 Or eqZ <> 0.0 Then
                PassearthquakeLoadsToPileCapGroup(F,
                                              F.SoilProfile,
                                                  eqX, eqY, eqZ)
            End If
            'get array of pts on cap that are Pts
            'pass to slab of pile group
            Dim RX() As Double
            Dim RY() As Double

            'find array of points defining cap
            F.GeneratePathPTS(RX, RY, True, False)

            Dim gmshPTS As New List(Of MeshNode)

            ' The cap outline is copied in reverse, so point iP takes entry (last - iP). With four
            ' points, the nodes come from indices 3, 2, 1, 0, which reverses the outline's
            ' winding. Each node gets id 0 and z 0.
            For iP As Integer = 0 To RX.GetUpperBound(0)

                gmshPTS.Add(New MeshNode(0, RX(RX.GetUpperBound(0) - iP), RY(RX.GetUpperBound(0) - iP), 0))


            Next

            Dim Mydir As String = MOD_DesignSection.GMSHdirectory

            Dim Ec As Double
            Dim Vc As Double
            Dim Gc As Double

            Dim Es As Double
            Dim Vs As Double
            Dim Gs As Double

            ' Concrete properties are the default. A footing of material Steal takes E, v and g
            ' from ModMain.Steel instead.
            Ec = ModMain.Concrete(F.ConcMatIndex).E
            Vc = ModMain.Concrete(F.ConcMatIndex).v
            Gc = ModMain.Concrete(F.ConcMatIndex).g

            If F.MaterialType = MOD_Footings.FootingMaterial.Steal Then
                Ec = ModMain.Steel(F.SteelMatIndex).E
                Vc = ModMain.Steel(F.SteelMatIndex).v
                Gc = ModMain.Steel(F.SteelMatIndex).g
            End If



            ' The slab is defined from the reversed outline, the cap thickness, centre and base
            ' elevation, and the unit-scaled modulus. The piles are attached at LocalX and LocalY
            ' in list order.
            F.SoilProfile.DefineSlabandPiles(Mydir,
                                                   gmshPTS,
                                                   F.Thickness,
                                                   F.CenterX,
                                                   F.CenterY,
                                                   F.BaseElevation,
                                                   nEl * Ec,
                                                   Vc,
                                                   Gc,
                                                   Mypiles,
                                                   LocalX,
                                                   LocalY,
                                                   F.IgnorePileCapWeight,
                                                   F.RigidPerimeterConnection,
                                                   F.THETA)



            ' Post-processing runs on the slab just defined and uses the same outline nodes.
            F.SoilProfile.AddSlabPostProcessing(F,
                                                      gmshPTS,
                                                      iST)

            If F.TreatAsPileRaft = True Then
                ' Case 0 gives the raft one lateral stiffness from SetLateralK at the footing
                ' centre, applied together with PYraftC. Case 1 sets raft springs at each point
                ' through tempFTC.
                Select Case F.PileRaftSoilSpringMethod
                    Case 0
                        Dim solder As Double
                        solder = tempFTC.SetLateralK(F, iST, F.CenterX, F.CenterY, MySoils, DS)
                        F.SoilProfile.addraftproperties(PYraftC, F, solder)

                    Case 1
                        'SET LATERAL FOOTING PY for pile raft on model-----user raft on fixity on springs-
                        Dim QA As Double
                        ' On an exception the error is shown and then raised again, so no model
                        ' is written. Any method other than 0 or 1 adds no
                        ' raft properties.
                        Try
                            F.SoilProfile.addraftpropertiesAtEachPT(tempFTC, F, MySoils, QA, DQ, DS, OptUseBearingLimit, LoadMethod, qExpCorrectionMethod, iST)

                        Catch ex As Exception
                            MsgBox(ex.ToString)
                            Throw
                        End Try

                End Select

            End If

            'pass slab springs used to model user defined raft restraint into pilegroup analysis
            For ir As Integer = 0 To F.RestrainSlabSprings.Count - 1

                ' User-defined slab restraint springs are appended after the raft properties,
                ' adding to the springs already in the slab list.
                F.SoilProfile.slab.Springs.Add(F.RestrainSlabSprings(ir))

            Next

            'now create OpenSees model from properties
            Dim OpenSeesDir As String = ModMain.OpenSeesDIR

            ' The Tcl model is written last, once the slab, piles, loads and springs are all in
            ' F.SoilProfile. It uses this stage's pile springs, the pile-raft flag, case 0's
            ' F_RES, and the caller's node, element, section and material index counters.
            F.SoilProfile.CreateTclModelLORNETIA(F,
                                                    foundationid,
                                                    OpenSeesDir,
                                                    filename,
                                                    SP,
                                                    iST,
                                                    bentid,
                                                    F.PileSprings(iST),
                                                    F.TreatAsPileRaft,
                                                    EqCode.Cases(0).F_RES,
                                                    NodeIndex,
                                                    ElementIndex,
                                                    sectionIndex,
                                                    materialIndex)

        End Sub
        ''' <summary>
        ''' Returns nStages + 1 factors, one for each stage from 0 through nStages inclusive; for
        ''' example, nStages 3 gives four entries. Each entry is 1 when LateralGroupMode is 1, and
        ''' otherwise the factor for pile iPile at that stage.
        ''' </summary>
        Public Function GenerateLateralInteractionListForPilesAllStages(ByRef F As FootingModule.Footing, ByRef nStages As Integer, ByRef iPile As Integer, ByRef RATIO_D As Double, ByRef RED_SIDE As Double, ByRef RED_FRONT As Double, ByRef RED_BACK As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As List(Of Double)

            Dim Myout As New List(Of Double)

            For iST As Integer = 0 To nStages


                Dim F1 As Double = 1

                If F.LateralGroupMode <> 1 Then 'celential formula for pile spacing effects-pile driven into cohesive soil
                    F1 = GenerateLateralInteractionFactorForPilesAtStage(F, iST, iPile, RATIO_D, RED_SIDE, RED_FRONT, RED_BACK, MyI)
                End If

                Myout.Add(F1)
            Next

            Return Myout
        End Function

        Public Function GenerateLateralInteractionFactorForPilesAtStage(ByRef F As FootingModule.Footing, ByRef MyN1 As Integer, ByRef iPile As Integer, ByRef RATIO_D As Double, ByRef RED_SIDE As Double, ByRef RED_FRONT As Double, ByRef RED_BACK As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            Dim iST As Integer

            iST = MyN1
            ' Stages past the end of F.IsActive use its last entry. With an upper bound of 3,
            ' stages 4 and 5 are both evaluated as stage 3.
            iST = Math.Min(iST, F.IsActive.GetUpperBound(0))

            ' An inactive stage returns 1, meaning no interaction reduction.
            If F.IsActive(iST) = False Then Return 1

            Dim Px As Double = F.GetLoadX(iST, False)
            Dim Py As Double = F.GetLoadY(iST, False)

            ' When there is no lateral load in either direction, Px is set to 1, so the direction
            ' is taken along X and FindAnglefromX still gets a nonzero vector.
            If Px = 0 And Py = 0 Then Px = 1

            Dim Rot As Double
            Dim xc As Double = 0
            Dim yc As Double = 0
            ' Rot, measured about a zero origin, is passed with RATIO_D and the three reduction
            ' values to a new PileGroupLoadCalculator, which compares pile iPile with the whole
            ' F.Piles list.
            Rot = FindAnglefromX(Px, Py, xc, yc)

            'get interaction factor from table

            Return New FootingPileAnalysis.PileGroupLoadCalculator().CalculateInteractionEffectBetweenPileAndPileList(F.Piles(iPile).Element.MyPile,
                                                                     F.Piles,
                                                                     iPile,
                                                                     Rot,
                                                                     RATIO_D,
                                                                     RED_SIDE,
                                                                     RED_FRONT,
                                                                     RED_BACK,
                                                                     MyI, CountryLookup.Project3D)


        End Function

    End Class

End Module
