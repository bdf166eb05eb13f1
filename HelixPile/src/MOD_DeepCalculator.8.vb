' Fills the wall solver's per-node soil springs with stage-by-stage soil data taken from the
' boring at the wall's X position. The zoned entry point builds one equivalent boring from the
' first surface line. For each stage it applies that stage's soil zones to a fresh copy and passes
' it to the left-side routine, which writes the ActiveSprings arrays, and later to the right-side
' routine, which writes the PassiveSprings arrays. Both routines find each node's layer by walking
' down the boring as the node index grows. They convert unit weights, cohesion and Reese k with
' factors from the project settings. The entry point then marks springs active or submerged per
' stage by comparing node elevations with the ground surface and water levels, and a separate
' dispatcher picks the base or custom-line strength setup for one stage.
Imports STRUCTLIB
Imports HELPER_Symbolic
Imports HelixPile.DeepCalculatorSimple.MeshPrepSimple
Imports HelixPile.DeepCalculatorSimple.SoilSpring_SimplifiedMesh
Imports HelixPile.MOD_ConstraintClass
Imports HelixPile.MOD_WaterPressure
Imports HelixPile.MODwater
Imports HelixPile.MOD_WallResults
Partial Module MOD_DeepCalculator


    Partial Public Class DeepCalculatorSimple
        ' Stage.UndrainedAnalysis as the drained/undrained buttons set it (0, 1 and 3).
        Private Enum enumUndrainedAnalysis
            Drained = 0
            Undrained = 1
            ''' <summary>
            ''' No member has the value 2, so a stage holding 2 matches no Case in the Select blocks
            ''' below and keeps its drained parameters, just as Drained does.
            ''' </summary>
            Auto = 3
        End Enum



        ''' <summary>
        ''' Sets soil properties for every stage on both sides of one wall, then the per-stage
        ''' activation and submergence flags. MyST supplies the stage count and water data, and DS
        ''' supplies the surface lines, soil zones and stage settings.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStandardPropCustomLayerLines_WitZones(ByVal MyB1 As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef MyGWT As FlowBoundaryHelpers.FlowSettings, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef DS As SummaryTableBuilder.DesignSection, ByRef CheckActivationsB As Boolean, ByRef Windex As Integer, ByRef Winst As MOD_WallResults.WallInstance, ByRef P3 As CountryLookup.ProjectModel)

            Dim Myi, Myj As Integer

            Dim B As New BoringHelpers.Boring(False)
            MyB1.CopyTo(B)
            Dim N As Integer = B.Nlayers
            Dim NStages As Integer = MyST.Count - 1
            Dim AmtWater As Double
            Dim AmtWaterExc As Double

            Dim Bx = New BoringHelpers.Boring(False)
            ' Builds the equivalent boring at the wall's X from the first surface line. Bx itself
            ' is never altered, so every stage starts from the same layering.
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(0, MyW.RES.X, DS, Bx, MySoils, P3)
            For Myi = 0 To MyST.Count - 1
                ' Each stage gets a fresh copy of Bx, so whatever the zone adjustment does to B
                ' for one stage cannot carry into the next stage.
                Bx.CopyTo(B)
                Call SoilModel.SoilZone.AdjustBoringForZones(B, Myi, MyW.RES.X, MySoils, DS.SoilZones)
                Call Setup_LeftSoilSpringsStandardOneStage(B, MyW, MySoils, Myi, DS)
            Next

            ' The equivalent boring is regenerated with the same arguments before the right-side
            ' pass, and again each stage gets its own zone-adjusted copy.
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(0, MyW.RES.X, DS, Bx, MySoils, P3)
            ' The right side runs only after every stage of the left side is done. The
            ' single-layer right-side routine copies some values from ActiveSpringsA, so swapping
            ' these two loops would make it read data that has not been filled yet.
            For Myi = 0 To MyST.Count - 1
                Bx.CopyTo(B)
                Call SoilModel.SoilZone.AdjustBoringForZones(B, Myi, MyW.RES.X, MySoils, DS.SoilZones)
                Call Setup_RightSoilSpringsStandardOneStage(B, MyW, MySoils, Myi, DS)
            Next


            ' Second phase: for each stage, decide which springs take part and which lie below
            ' water. NStages is MyST.Count - 1, so this loop covers the same stage indices as the
            ' loops above.
            For Myi = 0 To NStages
                Dim Nsurf = MyST.Item(Myi).LeftSurface.GetUpperBound(0)
                ' AmtWater is compared with the ActiveSprings nodes and AmtWaterExc with the
                ' PassiveSprings nodes. This lets the two sides have different water levels,
                ' WaterData.Z for the first and WaterData.PrimaryValue for the second.
                AmtWater = MyST.Item(Myi).WaterData.Z
                AmtWaterExc = MyST.Item(Myi).WaterData.PrimaryValue
                ' With a custom water line, both levels become the line's height at the wall X, so
                ' both sides see the same water elevation.
                If MyST.Item(Myi).WaterData.UseWaterLine Then
                    AmtWater = MyST.Item(Myi).WaterData.CustomSurface.Y_Surface(MyW.RES.X)
                    AmtWaterExc = MyST.Item(Myi).WaterData.CustomSurface.Y_Surface(MyW.RES.X)

                End If

                ' Ground surface elevation for this stage at the wall X. It is used for both the
                ' active and the passive springs below.
                Dim ysurfaceL As Double = ModMain.Y_surfaceGeneral(Myi, MyW.RES.X, DS)
                ' The loop runs up to NodeCount inclusive, so NodeCount is the last node index.
                ' The spring setup routines use the same bound.
                For MyJ = 0 To MyW.NodeCount


                    ' Activation is recomputed only when the caller asks for it; otherwise the
                    ' existing IsActive flags are kept. Submergence below is reset every time.
                    If CheckActivationsB Then
                        ' Nodes below the surface get both springs active, and nodes above get
                        ' both inactive. A node exactly at the surface keeps only its B spring:
                        ' surface at 10.0 and node EL 10.0 gives A = False, B = True. The passive
                        ' springs get the same split.
                        If MyW.RES.EL(MyJ) < ysurfaceL Then
                            MyW.ActiveSpringsA(MyJ).IsActive(Myi) = True
                            MyW.ActiveSpringsB(MyJ).IsActive(Myi) = True
                        End If
                        If MyW.RES.EL(MyJ) > ysurfaceL Then
                            MyW.ActiveSpringsA(MyJ).IsActive(Myi) = False
                            MyW.ActiveSpringsB(MyJ).IsActive(Myi) = False
                        End If
                        If MyW.RES.EL(MyJ) = ysurfaceL Then
                            MyW.ActiveSpringsA(MyJ).IsActive(Myi) = False
                            MyW.ActiveSpringsB(MyJ).IsActive(Myi) = True
                        End If

                        If MyW.RES.EL(MyJ) < ysurfaceL Then
                            MyW.PassiveSpringsA(MyJ).IsActive(Myi) = True
                            MyW.PassiveSpringsB(MyJ).IsActive(Myi) = True
                        End If
                        If MyW.RES.EL(MyJ) > ysurfaceL Then
                            MyW.PassiveSpringsA(MyJ).IsActive(Myi) = False
                            MyW.PassiveSpringsB(MyJ).IsActive(Myi) = False
                        End If
                        If MyW.RES.EL(MyJ) = ysurfaceL Then
                            MyW.PassiveSpringsA(MyJ).IsActive(Myi) = False
                            MyW.PassiveSpringsB(MyJ).IsActive(Myi) = True
                        End If
                    End If

                    ' The flags are cleared first, so they reflect only this comparison whatever
                    ' value they held before.
                    MyW.ActiveSpringsA(MyJ).IsSubmerged(Myi) = False
                    MyW.ActiveSpringsB(MyJ).IsSubmerged(Myi) = False
                    ' The test is strict, so a node exactly at the water level counts as dry. With
                    ' water at -2.0, node EL -3.0 is submerged and node EL -2.0 is not.
                    If MyW.RES.EL(MyJ) < AmtWater Then
                        MyW.ActiveSpringsA(MyJ).IsSubmerged(Myi) = True
                        MyW.ActiveSpringsB(MyJ).IsSubmerged(Myi) = True
                    End If
                    MyW.PassiveSpringsA(MyJ).IsSubmerged(Myi) = False
                    MyW.PassiveSpringsB(MyJ).IsSubmerged(Myi) = False
                    ' Passive-side springs use AmtWaterExc instead of AmtWater, with the same
                    ' strict test.
                    If MyW.RES.EL(MyJ) < AmtWaterExc Then
                        MyW.PassiveSpringsA(MyJ).IsSubmerged(Myi) = True
                        MyW.PassiveSpringsB(MyJ).IsSubmerged(Myi) = True
                    End If
                Next
            Next

        End Sub

        ''' <summary>
        ''' Writes one stage's soil data for ActiveSpringsA and ActiveSpringsB at every node, plus
        ''' Poisson's ratio, from a boring already adjusted for that stage. MyN is the stage index
        ''' used as the slot in every per-stage array, and boring layers are addressed from 1.
        ''' </summary>
        Public Shared Sub Setup_LeftSoilSpringsStandardOneStage(ByRef Myb As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
            Dim Myi As Integer
            Dim MyLayers As Integer = MyB.Nlayers
            Dim CLayer As Integer = 1
            ' The defaults 1000 and 144 are replaced right below by values from the project
            ' settings.
            Dim ConvC As Double = 1000.0
            Dim ConvKR As Double = 144.0

            ' ConvC holds the reciprocal of the project factor; unit weights are divided by it and
            ' cohesion is multiplied by it. With a project factor of 0.001, ConvC becomes 1000 and
            ' a unit weight of 120 is stored as 0.12.
            ConvC = 1.0 / DS.ProjectInfo.ConvC
            ' ConvKR is the square of the project length factor. With ConvLD = 12 it is 144, so a
            ' kReese of 100 with ConvC 1000 becomes 100 / 1000 * 144 = 14.4.
            ConvKR = DS.ProjectInfo.ConvLD ^ 2

            ' With a single layer, every node gets layer 1 without any elevation test; with more
            ' layers, each node's layer is found by elevation. A boring with zero layers matches
            ' neither case, and nothing is written for this stage.
            Select Case MyLayers '# of layers at the current X Location
                Case 1
                    'Main Loop
                    Try
                        ' An exception inside this loop ends the loop, so nodes after the failing
                        ' one keep whatever values they already had.
                        For Myi = 0 To MyW.NodeCount
                            'Left side begin
                            'Row I
                            MyW.ActiveSpringsA(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                            MyW.ActiveSpringsB(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex

                            MyW.ActiveSpringsA(Myi).LayerIndex(MyN) = 1
                            MyW.ActiveSpringsB(Myi).LayerIndex(MyN) = 1
                            ' Friction angle is stored in radians, while unit weights and cohesion
                            ' are converted with ConvC.
                            MyW.ActiveSpringsB(Myi).FrictionAngle(MyN) = ToRadians(MySoils(MyB.Layers(CLayer).SoilTypeIndex).FrictionAngle)
                            MyW.ActiveSpringsB(Myi).Cohesion(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).Cohesion * ConvC

                            ' Only SoilType 1 soils can start undrained, and they take the soil's
                            ' IsUndrained flag. Every other soil type is marked drained.
                            If MySoils(MyB.Layers(CLayer).SoilTypeIndex).SoilType <> 1 Then
                                MyW.ActiveSpringsA(Myi).InitialUndrained(MyN) = False
                                MyW.ActiveSpringsB(Myi).InitialUndrained(MyN) = False

                            Else
                                MyW.ActiveSpringsA(Myi).InitialUndrained(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).IsUndrained
                                MyW.ActiveSpringsB(Myi).InitialUndrained(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).IsUndrained

                            End If

                            MyW.ActiveSpringsA(Myi).UnitWeightTotal(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightTotal / ConvC
                            MyW.ActiveSpringsA(Myi).UnitWeightDry(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightDry / ConvC
                            MyW.ActiveSpringsA(Myi).e50(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).e50 / 100.0
                            MyW.ActiveSpringsA(Myi).k(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).kReese / ConvC * ConvKR
                            MyW.ActiveSpringsA(Myi).OCR(0) = MyB.Layers(CLayer).OCR
                            MyW.ActiveSpringsA(Myi).Ko(MyN) = MyB.Layers(CLayer).Ko
                            MyW.ActiveSpringsA(Myi).Fr(MyN) = MyW.ActiveSpringsB(Myi).Fr(MyN)
                            MyW.ActiveSpringsA(Myi).c(MyN) = MyW.ActiveSpringsB(Myi).c(MyN)


                            'Row J
                            MyW.ActiveSpringsB(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                            MyW.ActiveSpringsB(Myi).gT(MyN) = MyW.ActiveSpringsA(Myi).gT(MyN)
                            MyW.ActiveSpringsB(Myi).gD(MyN) = MyW.ActiveSpringsA(Myi).gD(MyN)
                            MyW.ActiveSpringsB(Myi).e50(MyN) = MyW.ActiveSpringsA(Myi).e50(MyN)
                            MyW.ActiveSpringsB(Myi).k(MyN) = MyW.ActiveSpringsA(Myi).k(MyN)
                            MyW.ActiveSpringsB(Myi).OCR(0) = MyB.Layers(CLayer).OCR
                            MyW.ActiveSpringsB(Myi).Ko = MyW.ActiveSpringsA(Myi).Ko
                            MyW.ActiveSpringsB(Myi).Fr(MyN) = MyW.ActiveSpringsA(Myi).Fr(MyN)

                            'Poisson's Ratio
                            MyW.PressureAu(Myi) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).PoissonRatio
                            ' Poisson's ratio is stored per node, not per stage, so each later
                            ' stage's call overwrites it. Both PressureAu and PressureAv get the
                            ' same value here.
                            MyW.PressureAv(Myi) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).PoissonRatio


                            MyW.ActiveSpringsA(Myi).fDM7 = MySoils(MyB.Layers(CLayer).SoilTypeIndex).InterfaceFriction
                            MyW.ActiveSpringsB(Myi).fDM7 = MySoils(MyB.Layers(CLayer).SoilTypeIndex).InterfaceFriction


                            MyW.ActiveSpringsA(Myi).Kx(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).ShearStiffnessZ
                            MyW.ActiveSpringsB(Myi).Kx(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).ShearStiffnessZ

                            ' For SoilType 1 soils, the stage's UndrainedAnalysis decides the
                            ' strength. Undrained always switches to zero friction with cohesion
                            ' equal to the undrained shear strength times ConvC. Auto does so only
                            ' where InitialUndrained was set above, and Drained keeps the drained
                            ' Fr and c.
                            If MySoils(MyB.Layers(CLayer).SoilTypeIndex).SoilType = 1 Then


                                Select Case DS.Stages(MyN).UndrainedAnalysis
                                    Case enumUndrainedAnalysis.Drained
                                        'Do Nothing for now
                                    Case enumUndrainedAnalysis.Undrained
                                        MyW.ActiveSpringsA(Myi).Fr(MyN) = 0.0
                                        MyW.ActiveSpringsA(Myi).c(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UndrainedShearStrength * ConvC

                                    Case enumUndrainedAnalysis.Auto
                                        If MyW.ActiveSpringsA(Myi).InitialUndrained(MyN) Then
                                            MyW.ActiveSpringsA(Myi).Fr(MyN) = 0.0
                                            MyW.ActiveSpringsA(Myi).c(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UndrainedShearStrength * ConvC
                                        End If

                                End Select

                            End If

                            ' The same rule is applied to the B spring. Its InitialUndrained comes
                            ' from the same soil, so A and B end with identical strengths.
                            If MySoils(MyB.Layers(CLayer).SoilTypeIndex).SoilType = 1 Then


                                Select Case DS.Stages(MyN).UndrainedAnalysis
                                    Case enumUndrainedAnalysis.Drained
                                        'Do Nothing for now
                                    Case enumUndrainedAnalysis.Undrained
                                        MyW.ActiveSpringsB(Myi).Fr(MyN) = 0.0
                                        MyW.ActiveSpringsB(Myi).c(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UndrainedShearStrength * ConvC

                                    Case enumUndrainedAnalysis.Auto
                                        If MyW.ActiveSpringsB(Myi).InitialUndrained(MyN) Then
                                            MyW.ActiveSpringsB(Myi).Fr(MyN) = 0.0
                                            MyW.ActiveSpringsB(Myi).c(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UndrainedShearStrength * ConvC
                                        End If

                                End Select

                            End If

                        Next


                    Catch ex As Exception
                        ' Shows the full exception text in a message box with a localized caption
                        ' and then returns normally, so the caller is not told the stage is
                        ' incomplete.
                        MsgBox(ex.ToString, , Reports.lstr(5281))
                    End Try


                ' Multi-layer case with two separate top-down passes, first for the B springs and
                ' then for the A springs, each restarting at layer 1. A pass advances at most one
                ' layer per node, so it relies on node elevations decreasing as the node index
                ' grows.
                Case Is > 1
                    CLayer = 1


                    For Myi = 0 To MyW.NodeCount

                        If CLayer + 1 <= MyLayers Then
                            If MyW.RES.EL(Myi) < MyB.Layers(CLayer).EL And MyW.RES.EL(Myi) > MyB.Layers(CLayer + 1).EL Then
                                CLayer = CLayer
                            End If
                            ' The B pass uses <=, so a node exactly on the top of the next layer
                            ' is assigned to that lower layer. If layer 2 starts at EL -5.0, a
                            ' node at -5.0 goes into layer 2.
                            If MyW.RES.EL(Myi) <= MyB.Layers(CLayer + 1).EL Then
                                CLayer = CLayer + 1

                            End If

                        End If
                        ' Keeps CLayer within the boring's layer count before it is used to index
                        ' Layers.
                        CLayer = Math.Min(CLayer, MyLayers)
                        ' For the B springs, InitialUndrained is written only for SoilType 1
                        ' soils; for other types the value already in the array is kept.
                        If MySoils(MyB.Layers(CLayer).SoilTypeIndex).SoilType = 1 Then
                            MyW.ActiveSpringsB(Myi).InitialUndrained(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).IsUndrained

                        End If
                        MyW.ActiveSpringsB(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                        MyW.ActiveSpringsB(Myi).LayerIndex(MyN) = CLayer
                        MyW.ActiveSpringsB(Myi).FrictionAngle(MyN) = ToRadians(MySoils(MyB.Layers(CLayer).SoilTypeIndex).FrictionAngle)

                        MyW.ActiveSpringsB(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex

                        'Soil Parameters and strengths

                        MyW.ActiveSpringsB(Myi).UnitWeightTotal(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.ActiveSpringsB(Myi).UnitWeightDry(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.ActiveSpringsB(Myi).e50(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).e50 / 100.0
                        MyW.ActiveSpringsB(Myi).k(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).kReese / ConvC * ConvKR
                        MyW.ActiveSpringsB(Myi).OCR(0) = MyB.Layers(CLayer).OCR
                        MyW.ActiveSpringsB(Myi).Ko(MyN) = MyB.Layers(CLayer).Ko
                        MyW.ActiveSpringsB(Myi).fDM7 = MySoils(MyB.Layers(CLayer).SoilTypeIndex).InterfaceFriction

                        MyW.ActiveSpringsB(Myi).Kx(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).ShearStiffnessZ

                        ' Poisson's ratio from the layer found by the B pass goes into PressureAv.
                        MyW.PressureAv(Myi) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).PoissonRatio

                    Next



                    ' The A pass restarts at the top layer, independent of where the B pass ended.
                    CLayer = 1

                    For Myi = 0 To MyW.NodeCount
                        If CLayer + 1 <= MyLayers Then
                            If MyW.RES.EL(Myi) < MyB.Layers(CLayer).EL And MyW.RES.EL(Myi) >= MyB.Layers(CLayer + 1).EL Then
                                CLayer = CLayer
                            End If
                            ' The A pass uses a strict <, so a node lying exactly on a layer top
                            ' stays in the layer above. With layer 2 starting at -5.0, a node at
                            ' -5.0 stays in layer 1 here while its B spring is in layer 2.
                            If MyW.RES.EL(Myi) < MyB.Layers(CLayer + 1).EL Then
                                CLayer = CLayer + 1
                            End If

                        End If

                        CLayer = Math.Min(CLayer, MyLayers)

                        MyW.ActiveSpringsA(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                        MyW.ActiveSpringsA(Myi).LayerIndex(MyN) = CLayer
                        MyW.ActiveSpringsA(Myi).FrictionAngle(MyN) = ToRadians(MySoils(MyB.Layers(CLayer).SoilTypeIndex).FrictionAngle)


                        ' Unlike in the B pass, soils other than SoilType 1 are explicitly set
                        ' drained for the A springs.
                        If MySoils(MyB.Layers(CLayer).SoilTypeIndex).SoilType <> 1 Then
                            MyW.ActiveSpringsA(Myi).InitialUndrained(MyN) = False
                        Else
                            MyW.ActiveSpringsA(Myi).InitialUndrained(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).IsUndrained
                        End If

                        MyW.ActiveSpringsA(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex


                        'Soil Parameters and strengths

                        MyW.ActiveSpringsA(Myi).UnitWeightTotal(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.ActiveSpringsA(Myi).UnitWeightDry(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.ActiveSpringsA(Myi).e50(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).e50 / 100.0
                        MyW.ActiveSpringsA(Myi).k(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).kReese / ConvC * ConvKR
                        MyW.ActiveSpringsA(Myi).OCR(0) = MyB.Layers(CLayer).OCR
                        MyW.ActiveSpringsA(Myi).Ko(MyN) = MyB.Layers(CLayer).Ko
                        MyW.ActiveSpringsA(Myi).fDM7 = MySoils(MyB.Layers(CLayer).SoilTypeIndex).InterfaceFriction

                        MyW.ActiveSpringsA(Myi).Kx(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).ShearStiffnessZ

                    Next

            End Select
        End Sub


        ''' <summary>
        ''' Mirrors the left-side setup for PassiveSpringsA and PassiveSpringsB of one stage, with
        ''' the same unit conversions, single-layer case and two-pass layer search. It does not
        ''' apply the undrained strength override.
        ''' </summary>
        Public Shared Sub Setup_RightSoilSpringsStandardOneStage(ByRef MyB As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
            Dim Myi As Integer

            Dim MyLayers As Integer = MyB.Nlayers
            Dim CLayer As Integer = 1

            Dim ConvC As Double = 1000.0
            Dim ConvKR As Double = 144.0

            ' Same conversions as the left side: ConvC is the reciprocal of the project factor and
            ' ConvKR the square of the length factor.
            ConvC = 1.0 / DS.ProjectInfo.ConvC
            ConvKR = DS.ProjectInfo.ConvLD ^ 2


            Select Case MyLayers  '# of layers at the current X Location

                Case 1
                    'Main Loop
                    Try

                        For Myi = 0 To MyW.NodeCount
                            'Right Side first
                            MyW.PassiveSpringsA(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                            MyW.PassiveSpringsB(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex

                            MyW.PassiveSpringsA(Myi).LayerIndex(MyN) = 1
                            MyW.PassiveSpringsB(Myi).LayerIndex(MyN) = 1


                            'Row j
                            If MySoils(MyB.Layers(CLayer).SoilTypeIndex).SoilType <> 1 Then
                                ' Only SoilType 1 soils take the soil's IsUndrained flag; all
                                ' other types start drained on both passive springs.
                                MyW.PassiveSpringsA(Myi).InitialUndrained(MyN) = False
                                MyW.PassiveSpringsB(Myi).InitialUndrained(MyN) = False
                            Else
                                MyW.PassiveSpringsA(Myi).InitialUndrained(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).IsUndrained
                                MyW.PassiveSpringsB(Myi).InitialUndrained(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).IsUndrained

                            End If

                            MyW.PassiveSpringsA(Myi).UnitWeightTotal(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightTotal / ConvC
                            MyW.PassiveSpringsA(Myi).UnitWeightDry(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightDry / ConvC
                            MyW.PassiveSpringsA(Myi).e50(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).e50 / 100.0
                            MyW.PassiveSpringsA(Myi).k(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).kReese / ConvC * ConvKR
                            MyW.PassiveSpringsA(Myi).OCR(0) = MyB.Layers(CLayer).OCR
                            MyW.PassiveSpringsA(Myi).Ko(MyN) = MyB.Layers(CLayer).Ko


                            'Row J
                            MyW.ActiveSpringsB(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                            ' These PassiveSpringsB values are taken from ActiveSpringsA of the
                            ' same node and stage, so the left-side setup for this stage must
                            ' already have run.
                            MyW.PassiveSpringsB(Myi).gT(MyN) = MyW.ActiveSpringsA(Myi).gT(MyN)
                            MyW.PassiveSpringsB(Myi).gD(MyN) = MyW.ActiveSpringsA(Myi).gD(MyN)
                            MyW.PassiveSpringsB(Myi).e50(MyN) = MyW.ActiveSpringsA(Myi).e50(MyN)
                            MyW.PassiveSpringsB(Myi).k(MyN) = MyW.ActiveSpringsA(Myi).k(MyN)
                            MyW.PassiveSpringsB(Myi).OCR(0) = MyB.Layers(CLayer).OCR
                            MyW.PassiveSpringsB(Myi).Ko(MyN) = MyW.ActiveSpringsA(Myi).Ko(MyN)


                            MyW.PassiveSpringsA(Myi).Kx(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).ShearStiffnessZ
                            MyW.PassiveSpringsB(Myi).Kx(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).ShearStiffnessZ

                            MyW.PassiveSpringsA(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                            'Poisson's Ratio
                            MyW.PressureAu(Myi) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).PoissonRatio
                            ' This runs after the left-side setup, so these per-node Poisson's
                            ' ratios replace the ones the left side wrote at the same nodes.
                            MyW.PressureAv(Myi) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).PoissonRatio

                            MyW.PassiveSpringsA(Myi).fDM7 = MySoils(MyB.Layers(CLayer).SoilTypeIndex).InterfaceFriction
                            MyW.PassiveSpringsB(Myi).fDM7 = MySoils(MyB.Layers(CLayer).SoilTypeIndex).InterfaceFriction

                        Next


                    Catch ex As Exception
                        ' Same handling as on the left side: the exception text is shown and the
                        ' remaining nodes of this stage are left unfilled.
                        MsgBox(ex.ToString, , Reports.lstr(5281))
                    End Try


                ' Same two-pass layer search as the left side. The B pass with <= puts a node on a
                ' boundary into the lower layer, and the A pass with < keeps it in the upper one.
                Case Is > 1

                    CLayer = 1

                    For Myi = 0 To MyW.NodeCount
                        If CLayer + 1 <= MyLayers Then
                            If MyW.RES.EL(Myi) < MyB.Layers(CLayer).EL And MyW.RES.EL(Myi) > MyB.Layers(CLayer + 1).EL Then
                                CLayer = CLayer
                            End If
                            If MyW.RES.EL(Myi) <= MyB.Layers(CLayer + 1).EL Then
                                CLayer = CLayer + 1

                            End If

                        End If
                        CLayer = Math.Min(CLayer, MyLayers)

                        ' InitialUndrained for PassiveSpringsB is written only for SoilType 1
                        ' soils; other types keep the existing value.
                        If MySoils(MyB.Layers(CLayer).SoilTypeIndex).SoilType = 1 Then
                            MyW.PassiveSpringsB(Myi).InitialUndrained(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).IsUndrained

                        End If
                        MyW.PassiveSpringsB(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                        MyW.PassiveSpringsB(Myi).LayerIndex(MyN) = CLayer
                        MyW.PassiveSpringsB(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                        MyW.PassiveSpringsB(Myi).UnitWeightTotal(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.PassiveSpringsB(Myi).UnitWeightDry(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.PassiveSpringsB(Myi).e50(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).e50 / 100.0
                        MyW.PassiveSpringsB(Myi).k(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).kReese / ConvC * ConvKR
                        MyW.PassiveSpringsB(Myi).OCR(0) = MyB.Layers(CLayer).OCR
                        MyW.PassiveSpringsB(Myi).Ko(MyN) = MyB.Layers(CLayer).Ko
                        MyW.PassiveSpringsB(Myi).fDM7 = MySoils(MyB.Layers(CLayer).SoilTypeIndex).InterfaceFriction

                        MyW.PassiveSpringsB(Myi).Kx(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).ShearStiffnessZ

                        ' The layer found for PassiveSpringsB sets PressureAv, and the A pass
                        ' below sets PressureAu.
                        MyW.PressureAv(Myi) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).PoissonRatio


                    Next


                    ' The A pass restarts from the top layer for its own walk down the nodes.
                    CLayer = 1
                    For Myi = 0 To MyW.NodeCount
                        If CLayer + 1 <= MyLayers Then
                            If MyW.RES.EL(Myi) < MyB.Layers(CLayer).EL And MyW.RES.EL(Myi) >= MyB.Layers(CLayer + 1).EL Then
                                CLayer = CLayer
                            End If
                            If MyW.RES.EL(Myi) < MyB.Layers(CLayer + 1).EL Then
                                CLayer = CLayer + 1

                            End If

                        End If

                        CLayer = Math.Min(CLayer, MyLayers)

                        MyW.PassiveSpringsA(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                        MyW.PassiveSpringsA(Myi).LayerIndex(MyN) = CLayer

                        ' The A springs are explicitly set drained for soils other than SoilType
                        ' 1.
                        If MySoils(MyB.Layers(CLayer).SoilTypeIndex).SoilType <> 1 Then
                            MyW.PassiveSpringsA(Myi).InitialUndrained(MyN) = False
                        Else

                            MyW.PassiveSpringsA(Myi).InitialUndrained(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).IsUndrained
                        End If


                        MyW.PassiveSpringsA(Myi).SoilIndex(MyN) = MyB.Layers(CLayer).SoilTypeIndex
                        MyW.PassiveSpringsA(Myi).UnitWeightTotal(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightTotal / ConvC
                        MyW.PassiveSpringsA(Myi).UnitWeightDry(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).UnitWeightDry / ConvC
                        MyW.PassiveSpringsA(Myi).e50(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).e50 / 100.0
                        MyW.PassiveSpringsA(Myi).k(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).kReese / ConvC * ConvKR
                        MyW.PassiveSpringsA(Myi).OCR(0) = MyB.Layers(CLayer).OCR
                        MyW.PassiveSpringsA(Myi).Ko(MyN) = MyB.Layers(CLayer).Ko
                        MyW.PassiveSpringsA(Myi).fDM7 = MySoils(MyB.Layers(CLayer).SoilTypeIndex).InterfaceFriction

                        MyW.PassiveSpringsA(Myi).Kx(MyN) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).ShearStiffnessZ

                        MyW.PressureAu(Myi) = MySoils(MyB.Layers(CLayer).SoilTypeIndex).PoissonRatio

                    Next

            End Select
        End Sub

        ''' <summary>
        ''' Sets soil strengths for one stage by delegating to the base or the custom-line routine.
        ''' Arguments pass through unchanged, and P3 reaches only the custom-line routine.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsOneStage(ByRef MyN As Integer, ByRef MyB As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings, ByRef MyGWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Windex As Integer, ByRef UseCustomLineMode As Boolean, ByRef Winst As MOD_WallResults.WallInstance, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef P3 As CountryLookup.ProjectModel)


            If UseCustomLineMode = False Then
                SetUp_SoilSpringStrengthsOneStage_BASE(MyN, MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, Windex, Winst, Soils)
            Else
                SetUp_SoilSpringStrengthsOneStage_CustomLine(MyN, MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, Windex, Winst, Soils, P3)

            End If

        End Sub


    End Class

End Module
