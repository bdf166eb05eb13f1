' Builds the per-stage soil spring set-up for one wall and the right-side vertical stress profile
' that feeds it. SetUp_SoilSpringStrengths picks a layer source (the borehole, or custom layer
' lines at the wall's x, each with or without soil zones) and runs the matching variant. Each
' variant assigns spring strengths stage by stage, then optionally switches springs on or off
' against the ground surface and flags them as submerged against the water level.
' Calculate_VerticalStresses_SoilRightSide fills the total and effective right-side stresses,
' which SV_Springs then copies into the passive springs. All routines share the WallSolver's
' node-by-stage arrays, indexed as (node, stage).
Imports HelixPile.Citations
Imports HelixPile.GeometryHelpers

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word



Partial Module MOD_DeepCalculator


    Partial Public Class DeepCalculatorSimple


        ''' <summary>
        ''' Integrates total vertical stress down the right side of the wall for stage MyN into
        ''' AtRestU, then stores total minus pore pressure in ResultsRa and writes sample
        ''' calculation lines to MyXML. Nodes are walked from index 0 downward, and each node adds
        ''' unit weight times the soil thickness between it and the node above. WaterPressureP must
        ''' already hold this stage's pore pressures.
        ''' </summary>
        Public Shared Sub Calculate_VerticalStresses_SoilRightSide(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MyB As BoringHelpers.Boring, ByRef MyST As StageListHelpers.StageSettings, ByRef MyGWT As FlowBoundaryHelpers.FlowSettings, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef IncludeSlabsB As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef P3 As CountryLookup.ProjectModel)
            'this sbr should ONLY be used for right side sressures... water from right side
            'this initializes SvTR and SvR
            Dim Indx As Integer
            Dim LayerInd As Integer = 1
            Dim i As Integer
            Dim ActiveStiffness As Double
            Dim ActivePush As Double = 1000.0 'default for SI units for testing
            Dim EndCoordinate As Double = MyW.RES.Top
            Dim UnitSystem As Integer = MyI.UnitSystem
            Dim TotalStressC As Double
            Dim D As Integer = 0

            ' Clears both columns over every elevation in RES.EL, not just up to NodeCount, so
            ' nodes above the surface or outside the loop range read zero rather than values from
            ' an earlier call.
            For i = 0 To MyW.RES.EL.GetUpperBound(0)
                MyW.AtRestU(i, MyN) = 0.0
                MyW.ResultsRa(i, MyN) = 0.0
            Next
            ' This overwrites the 1000 default, so dividing a unit weight by ActivePush is the
            ' same as multiplying it by ConvG. With ConvG = 1 the unit weights pass through
            ' unchanged.
            ActivePush = 1 / MyI.ConvG

            Dim X0 As Double
            Dim y0 As Double

            Dim XLeft As Double
            Dim XRight As Double
            Dim YLeft As Double
            Dim YRight As Double

            ' The right wall face sits at the wall's x plus its width W, and the left face sits at
            ' x.
            XLeft = MyW.RES.x
            XRight = MyW.RES.x + MyW.RES.W
            YLeft = ModMain.Y_Surface(XLeft, MyST)
            YRight = ModMain.Y_Surface(XRight, MyST)

            Dim WLeft As Double
            ' Water elevation on the right face for this stage, with the same x passed as both
            ' coordinates.
            WLeft = MODwater.Y_water(MyN, MyST.WaterData, XLeft, XLeft)
            Dim WRight As Double
            WRight = MODwater.Y_water(MyN, MyST.WaterData, XRight, XRight)

            MyW.AtRestU(0, MyN) = 0.0

            ' When the wall top is below the right ground surface, node 0 starts from the
            ' overburden that SVE gives at the top. Otherwise the integration below would begin at
            ' zero even though soil lies above the wall.
            If EndCoordinate < YRight Then
                'boring is deep than check coordinates
                TotalStressC = ModMain.SVE(MyN, XRight, EndCoordinate, WRight, 0, MyST, MyB, True, UnitSystem, MySoils, DS, False, UseCustomLineMode, SoilCodeDefaults.Columns(0), False)
                MyW.AtRestU(0, MyN) += TotalStressC
            End If

            If MyB.Nlayers = 1 Then
                LayerInd = 1
                ' Single-layer case: every node uses layer 1, so the only thing that changes the
                ' unit weight is the water level.
                For i = 1 To MyW.NodeCount
                    MyW.AtRestU(i, MyN) = 0.0
                    If MyW.RES.EL(i) <= WRight Then
                        ' Nodes at or below the right water level use total unit weight, and nodes
                        ' above it use dry unit weight. The weight chosen applies to the whole
                        ' segment from the node above down to this node.
                        ActiveStiffness = MySoils(MyB.Layers(LayerInd).SoilTypeIndex).UnitWeightTotal / ActivePush
                    Else
                        ActiveStiffness = MySoils(MyB.Layers(LayerInd).SoilTypeIndex).UnitWeightDry / ActivePush
                    End If
                    ' Only nodes below the right surface gain stress. Min clips the top of the
                    ' segment to the surface. Example: EL(i-1)=10, EL(i)=9, YRight=9.5, unit
                    ' weight 20, ConvG=1 gives AtRestU(i) = AtRestU(i-1) + 20*(9.5-9) =
                    ' AtRestU(i-1) + 10.
                    If MyW.RES.EL(i) < YRight Then
                        MyW.AtRestU(i, MyN) = MyW.AtRestU(i - 1, MyN) + ActiveStiffness * (Math.Min(MyW.RES.EL(i - 1), YRight) - MyW.RES.EL(i))
                    End If
                Next
            ElseIf MyB.Nlayers > 1 Then
                LayerInd = 1
                For i = 1 To MyW.NodeCount
                    MyW.AtRestU(i, MyN) = 0.0
                    ' Moves to the next layer once a node lies strictly below that layer's top
                    ' elevation. It can move at most one layer per node, and the Min clamp keeps
                    ' the index within Nlayers.
                    If LayerInd + 1 <= MyB.Nlayers AndAlso MyW.RES.EL(i) < MyB.Layers(LayerInd + 1).EL Then LayerInd = LayerInd + 1
                    LayerInd = Math.Min(LayerInd, MyB.Nlayers)
                    If MyW.RES.EL(i) <= WRight Then
                        ActiveStiffness = MySoils(MyB.Layers(LayerInd).SoilTypeIndex).UnitWeightTotal / ActivePush
                    Else
                        ActiveStiffness = MySoils(MyB.Layers(LayerInd).SoilTypeIndex).UnitWeightDry / ActivePush
                    End If
                    If MyW.RES.EL(i) < YRight Then
                        MyW.AtRestU(i, MyN) = MyW.AtRestU(i - 1, MyN) + ActiveStiffness * (Math.Min(MyW.RES.EL(i - 1), YRight) - MyW.RES.EL(i))
                    End If
                Next
            End If

            'adjust for water
            If WRight > YRight Then
                ' Ponded water above the right surface. The first node at or below the water level
                ' starts a pass over the rest of the wall, and Exit For makes that pass run only
                ' once.
                For i = 0 To MyW.NodeCount
                    If MyW.RES.EL(i) <= WRight Then
                        ' Weight of the water column standing on the surface. Example: WRight=12,
                        ' YRight=10, Height=10, ConvG=1 gives (12-10)*10*1 = 20, which is added to
                        ' every node below the surface.
                        TotalStressC = (WRight - YRight) * MyGWT.Height / ActivePush
                        For Indx = i To MyW.NodeCount
                            If MyW.RES.EL(Indx) >= YRight Then
                                ' Nodes in the free water above the soil carry only pore pressure,
                                ' so their total stress becomes WaterPressureP. Their effective
                                ' stress in ResultsRa then comes out as zero.
                                MyW.AtRestU(Indx, MyN) = MyW.WaterPressureP(Indx, MyN)
                            ElseIf MyW.RES.EL(Indx) < YRight Then
                                MyW.AtRestU(Indx, MyN) = MyW.AtRestU(Indx, MyN) + TotalStressC
                            End If
                        Next
                        Exit For
                    End If
                Next
            End If

            ' With a lining and seepage both enabled, the ponded-water surcharge is taken back
            ' off. It is clipped at zero when the water is below the surface.
            If MyST.WaterData.UseLining = True Then
                MyXML.Add_SimpleText("Lining is used (excavation side does not permit water to pass).")
                If MyST.UseSeepage Then
                    MyXML.Add_SimpleText("Right excavation side is plugged.")
                    y0 = YRight
                    TotalStressC = WRight - y0

                    TotalStressC = Math.Max(TotalStressC, 0)
                    ' Multiplying by ConvG here gives the same magnitude as the division by
                    ' ActivePush above. Example: water 2 above the surface with Height 10 removes
                    ' 20 again.
                    TotalStressC = TotalStressC * MyGWT.Height * MyI.ConvG
                    If TotalStressC > 0 Then
                        For i = 0 To MyW.NodeCount
                            ' Applies only to nodes that are both at or below the water and at or
                            ' below the surface.
                            If MyW.RES.EL(i) <= WRight And MyW.RES.EL(i) <= y0 Then MyW.AtRestU(i, MyN) -= TotalStressC
                        Next
                    End If
                End If
            End If

            i = 0
            Dim MyIndx = MyW.PassiveSpringsA(i).SoilIndex(MyN)
            For i = 0 To MyW.NodeCount
                ' Effective vertical stress is the total stress from AtRestU minus pore pressure,
                ' and SV_Springs later reads it from this column.
                MyW.ResultsRa(i, MyN) = MyW.AtRestU(i, MyN) - MyW.WaterPressureP(i, MyN)
                ' Writes one sample block whenever the right spring's soil index differs from the
                ' last one reported, and again at the last node. D starts at 0, so the first node
                ' whose index is nonzero is always reported. Example: indices 0,0,2,2,3 report the
                ' nodes at the first 2, the 3, and the last node.
                If MyW.PassiveSpringsB(i).SoilIndex(MyN) <> D Or i = MyW.NodeCount Then
                    'output right side
                    If Not MyW.ResultsRa(i, MyN) = 0.0 Then
                        MyXML.Add_SimpleText("Sample vertical effective stress calculation on right wall side at El. " & Math.Round(MyW.RES.EL(i), 3) & " " & DS.ProjectInfo.UnitL)
                        MyXML.Add_SimpleEqual("Total vertical stress on right side " & GeometryHelpers.GREEK_Sigma, "v.total.R", Math.Round(MyW.AtRestU(i, MyN), 3), DS.ProjectInfo.UnitS)
                        MyXML.Add_SimpleEqual("Water pressure on right side at point u", "water.R", Math.Round(MyW.WaterPressureP(i, MyN), 3), DS.ProjectInfo.UnitS)
                        MyXML.Add_TwoParameterSubtract(GeometryHelpers.GREEK_Sigma, "v.eff", GeometryHelpers.GREEK_Sigma, "v.total.R", "u", "water.R", Math.Round(MyW.ResultsRa(i, MyN), 3), DS.ProjectInfo.UnitS)
                    End If
                    ' D is updated only when a report point is reached, so the next report waits
                    ' for a further change in soil index.
                    D = MyW.PassiveSpringsB(i).SoilIndex(MyN)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Sets spring activity and widths for stage MyN from the ground surface on each wall face.
        ''' Left-face springs (ActiveSprings) follow YLeft and right-face springs (PassiveSprings)
        ''' follow YRight.
        ''' </summary>
        Public Shared Sub Activate_Springs(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection)
            'called after all other springs are activated

            Dim I As Integer
            Dim X0 As Double
            Dim XLeft As Double
            Dim XRight As Double
            Dim YLeft As Double
            Dim YRight As Double
            Dim WLeft As Double
            Dim WRight As Double
            Dim EndC As Double
            Dim IsSingle As Boolean

            ' Wall tip elevation, from the top elevation minus the wall length.
            EndC = MyW.RES.Top - MyW.RES.L

            XLeft = MyW.RES.x
            XRight = MyW.RES.x + MyW.RES.W
            YLeft = ModMain.Y_Surface(XLeft, MyST)
            YRight = ModMain.Y_Surface(XRight, MyST)
            WLeft = MODwater.Y_water(MyN, MyST.WaterData, XLeft, XLeft)
            WRight = MODwater.Y_water(MyN, MyST.WaterData, XRight, XRight)

            ' Iterates over node indices 0 to GetNd inclusive.
            For I = 0 To MyW.GetNd

                ' Below the surface both springs of a pair are on, and above it both are off. A
                ' node exactly on the surface keeps only spring B on. Example: YLeft=5 gives EL 4
                ' → A and B on, EL 5 → B only, EL 6 → both off.
                If MyW.RES.EL(I) < YLeft Then
                    MyW.ActiveSpringsA(I).IsActive(MyN) = True
                    MyW.ActiveSpringsB(I).IsActive(MyN) = True
                ElseIf MyW.RES.EL(I) = YLeft Then
                    MyW.ActiveSpringsA(I).IsActive(MyN) = False
                    MyW.ActiveSpringsB(I).IsActive(MyN) = True
                Else
                    MyW.ActiveSpringsA(I).IsActive(MyN) = False
                    MyW.ActiveSpringsB(I).IsActive(MyN) = False
                End If

                If MyW.RES.EL(I) < YRight Then
                    MyW.PassiveSpringsA(I).IsActive(MyN) = True
                    MyW.PassiveSpringsB(I).IsActive(MyN) = True
                ElseIf MyW.RES.EL(I) = YRight Then
                    MyW.PassiveSpringsA(I).IsActive(MyN) = False
                    MyW.PassiveSpringsB(I).IsActive(MyN) = True
                Else
                    MyW.PassiveSpringsA(I).IsActive(MyN) = False
                    MyW.PassiveSpringsB(I).IsActive(MyN) = False
                End If


                ' All four springs at the node get the wall spacing as their width in the bA, b
                ' and bP slots, whatever their activity.
                MyW.ActiveSpringsA(I).bA(MyN) = MyW.Spacing
                MyW.ActiveSpringsA(I).b(MyN) = MyW.Spacing
                MyW.ActiveSpringsA(I).bP(MyN) = MyW.Spacing

                MyW.ActiveSpringsB(I).bA(MyN) = MyW.Spacing
                MyW.ActiveSpringsB(I).b(MyN) = MyW.Spacing
                MyW.ActiveSpringsB(I).bP(MyN) = MyW.Spacing

                MyW.PassiveSpringsB(I).bA(MyN) = MyW.Spacing
                MyW.PassiveSpringsB(I).b(MyN) = MyW.Spacing
                MyW.PassiveSpringsB(I).bP(MyN) = MyW.Spacing

                MyW.PassiveSpringsA(I).bA(MyN) = MyW.Spacing
                MyW.PassiveSpringsA(I).b(MyN) = MyW.Spacing
                MyW.PassiveSpringsA(I).bP(MyN) = MyW.Spacing

                If IsSingle Then
                    'single boring, so both sides must be turned offEVERYWHERE
                    If Math.Round(MyW.RES.EL(I), 8) < Math.Round(EndC, 8) Then
                        MyW.ActiveSpringsA(I).IsActive(MyN) = False
                        MyW.ActiveSpringsB(I).IsActive(MyN) = False
                        MyW.PassiveSpringsA(I).IsActive(MyN) = False
                        MyW.PassiveSpringsB(I).IsActive(MyN) = False
                    ElseIf Math.Round(MyW.RES.EL(I), 8) = Math.Round(EndC, 8) Then
                        MyW.ActiveSpringsB(I).IsActive(MyN) = False
                        MyW.PassiveSpringsB(I).IsActive(MyN) = False
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Copies stage MyN vertical stresses into the springs. Left-face springs take AtRestV and
        ''' right-face springs take the effective ResultsRa, so
        ''' Calculate_VerticalStresses_SoilRightSide must already have run for this stage.
        ''' </summary>
        Public Shared Sub SV_Springs(ByVal MyN As Integer, ByRef MyW As WallAnalysis.WallSolver)
            Dim I As Integer
            For I = 0 To MyW.GetNd
                'MyW.Sv = Vertical stress only on waLl side, stores values at current step
                MyW.ActiveSpringsA(I).Sv(MyN) = MyW.AtRestV(I, MyN)
                MyW.ActiveSpringsB(I).Sv(MyN) = MyW.AtRestV(I, MyN)
                MyW.PassiveSpringsA(I).Sv(MyN) = MyW.ResultsRa(I, MyN)
                MyW.PassiveSpringsB(I).Sv(MyN) = MyW.ResultsRa(I, MyN)
            Next
        End Sub

        ''' <summary>
        ''' Entry point that fills the spring strengths for all stages, then lets later passes
        ''' override them. Exactly one base variant runs, chosen by UseCustomLineMode and by whether
        ''' the design section has soil zones. The soil type, SPT, CPT and optional su passes follow
        ''' in that order, and the activation recheck runs last.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengths(ByRef MyB As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings), ByVal MyGWT As FlowBoundaryHelpers.FlowSettings, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef CheckActivationsB As Boolean, ByRef Windex As Integer, ByRef UseCustomLineMode As Boolean, ByRef OptCheckSuSVE_LEM As Boolean, ByRef MyScratch As FileUtilities.LogFile, ByRef Borings As List(Of BoringHelpers.Boring), ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef SPT_Records As List(Of SptAnalysis.BoringRecord), ByRef CPTlogs As List(Of CptAnalysis.CptSounding), ByRef P3 As CountryLookup.ProjectModel)


            ' Borehole mode: layers come straight from MyB. Custom-line mode builds an equivalent
            ' boring at the wall's x instead.
            If UseCustomLineMode = False Then
                If (MyScratch IsNot Nothing) Then MyScratch.WriteMSG("10.1.A: Soil spring strengths for wall " & Windex & " defined from borehole " & MyB.Name)
                ' With no soil zones the boring is used as given. Otherwise it is adjusted per
                ' stage by the zone-aware variant.
                If (DS.SoilZones.Count = 0) Then
                    SetUp_SoilSpringStrengths_BASE(MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, CheckActivationsB, Windex, Soils, P3.SuProfiles)
                Else
                    SetUp_SoilSpringStrengths_BASE_WithSoilZones(MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, CheckActivationsB, Windex, Soils, P3.SuProfiles)
                End If

            ElseIf UseCustomLineMode = True Then
                If (MyScratch IsNot Nothing) Then MyScratch.WriteMSG("10.1.B: Soil spring strengths for wall " & Windex & " defined from custom layer lines at wall coordinates" & MyW.RES.x)
                If (DS.SoilZones.Count = 0) Then
                    SetUp_SoilSpringStrengthsCustomLayerLines(MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, CheckActivationsB, Windex, Soils, P3)
                Else
                    SetUp_SoilSpringStrengthsCustomLayerLines_WithSoilZones(MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, CheckActivationsB, Windex, Soils, P3)
                End If
            End If

            'these three sbrs overwrite previous once they determine that their subset is defined on the design section
            SetUp_SoilSpringSoilTypes(MyW, MySoils, MyST.Count - 1)
            ' The CPT pass runs after the SPT pass, so where both subsets are defined on the
            ' design section the CPT values are the ones left in place.
            SetUp_SoilSpringStrengthsSPT_DS(MyW, DS.Options, True, DS.ProjectInfo, DS, UserSoilCode1, SPT_Records)
            SetUp_SoilSpringStrengthsCPT_DS(MyW, DS.Options, False, DS.ProjectInfo, DS, UserSoilCode1, CPTlogs, MySoils, Borings)

            ' Optional pass that recomputes clay su at every stage, controlled by
            ' DS.UpdateSuAtEveryStage.
            If (OptCheckSuSVE_LEM = True) Then
                'this next call updates su at every stage using sf ONLY when Usve = 1... however, most wall anbalysis users do not select this and instead, use st. not, sv! it makes a VERY huge change!
                SetUp_SuSVE_ClayStrengthsAllStages(0, MyW, MySoils, MyST, UserSoilCode1, DS.UpdateSuAtEveryStage, DS.ProjectInfo)
            End If


            'this sbr makes sure spring curve activations are correct (DS can go below)
            RecheckSoilSpringAct(MyW, MyST)
        End Sub

        ''' <summary>
        ''' Borehole-based strengths with no soil zones. Both wall faces get strengths from the same
        ''' boring for every stage 0..Nst. Then per stage the springs are optionally re-activated
        ''' against the ground surface at the wall's x, and flagged as submerged against the left
        ''' and right water levels.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengths_BASE(ByVal MyB As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef MyGWT As FlowBoundaryHelpers.FlowSettings, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef CheckActivationsB As Boolean, ByRef Windex As Integer, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef SUPROFS As List(Of ProfileStore.Profile))

            'we calculate p soil spring strength numbers with this sbr
            'called from SetUp_SoilSpringStrengths
            Dim Nlayers As Integer = MyB.Nlayers
            Dim Nst As Integer = MyST.Count - 1 'last stage
            Dim Ks As Double = 1 / DS.ProjectInfo.ConvC
            Dim K2 As Double = DS.ProjectInfo.ConvLD ^ 2
            Dim Indx As Integer
            Dim i As Integer

            Dim YUW As Double, YUWE As Double
            Dim y1w As Double, YUWE1 As Double
            Dim INDY As Integer

            ' Stage indices run from 0 to Count-1 inclusive, and each stage sets the left face and
            ' then the right face.
            For i = 0 To Nst
                SetLeftSideSprings(MyB, i, MyW, MySoils, MyST, UserSoilCode1, DS, Soils, SUPROFS)
                SetRightSideSprings(MyB, i, MyW, MySoils, MyST, UserSoilCode1, DS, Soils, SUPROFS)
            Next

            'turn off those soil springs are are below groundwater
            Dim IP As Integer

            For i = 0 To Nst
                IP = MyST(i).LeftSurface.GetUpperBound(0)
                ' By default the left water level is WaterData.Z and the right one is
                ' WaterData.PrimaryValue.
                YUW = MyST(i).WaterData.Z 'water elevation at left (Stage.WaterData.z + upper left surcharge y1)
                YUWE = MyST(i).WaterData.PrimaryValue 'water elevation and right (Stage.WaterData.PrimaryValue + lower right surcharge y2)
                ' A custom water line replaces both levels with its elevation at the wall's x, so
                ' both faces then share one water level.
                If MyST(i).WaterData.UseWaterLine = True Then
                    YUW = MyST(i).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                    YUWE = MyST(i).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                End If

                ' Ground surface elevation at the wall's x for this stage. Both faces are tested
                ' against this one value.
                y1w = ModMain.Y_SurfaceGeneral(i, MyW.RES.x, DS)

                For INDY = 0 To MyW.NodeCount()
                    ' When CheckActivationsB is False, IsActive keeps whatever the strength
                    ' routines set and only the submergence flags are rewritten.
                    If CheckActivationsB = True Then
                        'use soil layer on stage rather than wall springs.. OK? Or not? we can allow springs over groundwater.
                        If MyW.RES.EL(INDY) < y1w Then
                            MyW.ActiveSpringsA(INDY).IsActive(i) = True
                            MyW.ActiveSpringsB(INDY).IsActive(i) = True
                        End If

                        If MyW.RES.EL(INDY) > y1w Then
                            MyW.ActiveSpringsA(INDY).IsActive(i) = False
                            MyW.ActiveSpringsB(INDY).IsActive(i) = False
                        End If

                        If MyW.RES.EL(INDY) = y1w Then
                            MyW.ActiveSpringsA(INDY).IsActive(i) = False
                            MyW.ActiveSpringsB(INDY).IsActive(i) = True
                        End If

                        If MyW.RES.EL(INDY) < y1w Then
                            MyW.PassiveSpringsA(INDY).IsActive(i) = True
                            MyW.PassiveSpringsB(INDY).IsActive(i) = True
                        End If

                        If MyW.RES.EL(INDY) > y1w Then
                            MyW.PassiveSpringsA(INDY).IsActive(i) = False
                            MyW.PassiveSpringsB(INDY).IsActive(i) = False
                        End If

                        If MyW.RES.EL(INDY) = y1w Then
                            MyW.PassiveSpringsA(INDY).IsActive(i) = False
                            MyW.PassiveSpringsB(INDY).IsActive(i) = True
                        End If

                    End If

                    'passive springs acting on left wall side which are below groundwater are submerged, or dried up do to plugged exc side
                    MyW.ActiveSpringsA(INDY).IsSubmerged(i) = False
                    ' Flags are reset to False first so a flag from an earlier pass of this stage
                    ' cannot survive. The test is strict, so a node exactly at the water level is
                    ' not submerged.
                    MyW.ActiveSpringsB(INDY).IsSubmerged(i) = False
                    If MyW.RES.EL(INDY) < YUW Then
                        MyW.ActiveSpringsA(INDY).IsSubmerged(i) = True
                        MyW.ActiveSpringsB(INDY).IsSubmerged(i) = True
                    End If

                    'passive springs acting on right wall side which are below groundwater are submerged, or dried up do to plugged exc side
                    MyW.PassiveSpringsA(INDY).IsSubmerged(i) = False
                    MyW.PassiveSpringsB(INDY).IsSubmerged(i) = False
                    ' Right-face springs use the right water level YUWE with the same strict test.
                    If MyW.RES.EL(INDY) < YUWE Then
                        MyW.PassiveSpringsA(INDY).IsSubmerged(i) = True
                        MyW.PassiveSpringsB(INDY).IsSubmerged(i) = True
                    End If

                Next
            Next

        End Sub

        ''' <summary>
        ''' Custom-layer-line variant. It builds a boring at the wall's x from the first surface
        ''' line on the design section, sets left-face then right-face strengths for every stage
        ''' from it, and applies the same activation and submergence pass as the borehole variant.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCustomLayerLines(ByVal MyB1 As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef MyGWT As FlowBoundaryHelpers.FlowSettings, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef CheckActivationsB As Boolean, ByRef Windex As Integer, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef P3 As CountryLookup.ProjectModel)

            'We are using dynamic layer creation here
            Dim myN As Integer
            Dim i As Integer
            ' Works on a copy so the caller's boring keeps its original layers.
            Dim myB As New BoringHelpers.Boring(False)
            MyB1.CopyTo(myB, False, False)
            Dim Nlayers As Integer = myB.Nlayers
            Dim Nst As Integer = MyST.Count - 1 'last stage
            Dim Ks As Double = 1 / DS.ProjectInfo.ConvC
            Dim K2 As Double = DS.ProjectInfo.ConvLD ^ 2
            Dim Indx As Integer
            Dim YUW As Double, YUWE As Double
            Dim y1w As Double, YUWE1 As Double
            Dim INDY As Integer
            Dim IP As Integer


            Dim MyLeftSurf As SurfaceLineModule.SurfaceLine = DS.SurfaceLines(0)
            ' Rebuilds myB's layers from DS.SurfaceLines(0) at the wall's x, using stage 0. The
            ' resulting boring is used for all stages.
            MyLeftSurf.GenerateEquivalentBoringAtX(0, MyW.RES.x, DS, myB, MySoils, P3)
            Nlayers = myB.Nlayers

            ' All left-face stages are set first, and the right-face stages follow in a separate
            ' loop over the same boring.
            For i = 0 To Nst
                SetLeftSideSprings(myB, i, MyW, MySoils, MyST, UserSoilCode1, DS, Soils, P3.SuProfiles)
            Next

            Nlayers = myB.Nlayers


            For i = 0 To Nst
                SetRightSideSprings(myB, i, MyW, MySoils, MyST, UserSoilCode1, DS, Soils, P3.SuProfiles)
            Next

            For i = 0 To Nst
                IP = MyST(i).LeftSurface.GetUpperBound(0)
                YUW = MyST(i).WaterData.Z 'water elevation at left (Stage.WaterData.z + upper left surcharge y1)
                YUWE = MyST(i).WaterData.PrimaryValue 'water elevation and right (Stage.WaterData.PrimaryValue + lower right surcharge y2)
                ' Here the custom water line replaces only the left level. The right faces stay at
                ' WaterData.PrimaryValue.
                If MyST(i).WaterData.UseWaterLine = True Then
                    YUW = MyST(i).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                End If

                y1w = ModMain.Y_SurfaceGeneral(i, MyW.RES.x, DS)

                For INDY = 0 To MyW.NodeCount()
                    If CheckActivationsB = True Then
                        'use soil layer on stage rather than wall springs.. OK? Or not? we can allow springs over groundwater.
                        If MyW.RES.EL(INDY) < y1w Then
                            MyW.ActiveSpringsA(INDY).IsActive(i) = True
                            MyW.ActiveSpringsB(INDY).IsActive(i) = True
                        End If

                        If MyW.RES.EL(INDY) > y1w Then
                            MyW.ActiveSpringsA(INDY).IsActive(i) = False
                            MyW.ActiveSpringsB(INDY).IsActive(i) = False
                        End If

                        ' The on-surface case for left-face springs compares against the Y of the
                        ' last point of this stage's LeftSurface, while the other tests use y1w.
                        If MyW.RES.EL(INDY) = MyST(i).LeftSurface(IP).Y Then
                            MyW.ActiveSpringsA(INDY).IsActive(i) = False
                            MyW.ActiveSpringsB(INDY).IsActive(i) = True
                        End If

                        If MyW.RES.EL(INDY) < y1w Then
                            MyW.PassiveSpringsA(INDY).IsActive(i) = True
                            MyW.PassiveSpringsB(INDY).IsActive(i) = True
                        End If

                        If MyW.RES.EL(INDY) > y1w Then
                            MyW.PassiveSpringsA(INDY).IsActive(i) = False
                            MyW.PassiveSpringsB(INDY).IsActive(i) = False
                        End If

                        If MyW.RES.EL(INDY) = y1w Then
                            MyW.PassiveSpringsA(INDY).IsActive(i) = False
                            MyW.PassiveSpringsB(INDY).IsActive(i) = True
                        End If

                    End If

                    'passive springs acting on left wall side which are below groundwater are submerged, or dried up do to plugged exc side
                    MyW.ActiveSpringsA(INDY).IsSubmerged(i) = False
                    MyW.ActiveSpringsB(INDY).IsSubmerged(i) = False
                    If MyW.RES.EL(INDY) < YUW Then
                        MyW.ActiveSpringsA(INDY).IsSubmerged(i) = True
                        MyW.ActiveSpringsB(INDY).IsSubmerged(i) = True
                    End If

                    'passive springs acting on right wall side which are below groundwater are submerged, or dried up do to plugged exc side
                    MyW.PassiveSpringsA(INDY).IsSubmerged(i) = False
                    MyW.PassiveSpringsB(INDY).IsSubmerged(i) = False
                    If MyW.RES.EL(INDY) < YUWE Then
                        MyW.PassiveSpringsA(INDY).IsSubmerged(i) = True
                        MyW.PassiveSpringsB(INDY).IsSubmerged(i) = True
                    End If

                Next
            Next
        End Sub

        ''' <summary>
        ''' Soil-zone variant of the borehole set-up. Each stage gets its own copy of the boring
        ''' adjusted for that stage's zones at the wall's x before its strengths are set. The
        ''' activation and submergence pass then matches the borehole variant, including the shared
        ''' custom water line.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengths_BASE_WithSoilZones(ByVal MyB1 As BoringHelpers.Boring, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As List(Of StageListHelpers.StageSettings), ByRef MyGWT As FlowBoundaryHelpers.FlowSettings, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef UserSoilCode1 As SoilCodeDefaults.SoilCodeSet, ByRef DS As SummaryTableBuilder.DesignSection, ByRef CheckActivationsB As Boolean, ByRef Windex As Integer, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef SUPROFS As List(Of ProfileStore.Profile))

            'we calculate p soil spring strength numbers with this sbr
            'called from SetUp_SoilSpringStrengths

            Dim MyN As Integer
            Dim i As Integer
            Dim Nst As Integer = MyST.Count - 1 'last stage
            Dim Indx As Integer

            Dim YUW As Double, YUWE As Double
            Dim y1w As Double
            Dim INDY As Integer


            Dim MyBWorking As New BoringHelpers.Boring(False)
            ' Working copy, so zone adjustments never change the caller's boring.
            MyB1.CopyTo(MyBWorking, False, False)         'make a copy of the original borings, that always has all the original soil layer data
            SoilModel.SoilZone.AdjustBoringForZones(MyBWorking, 0, MyW.RES.x, MySoils, DS.SoilZones)  'now update it for max mines, strengths, etc. - if necessary

            Dim Ks As Double = 1 / DS.ProjectInfo.ConvC
            Dim K2 As Double = DS.ProjectInfo.ConvLD ^ 2

            For i = 0 To Nst
                ' Re-copying from the original at the start of every stage keeps one stage's zone
                ' changes from carrying over into the next.
                MyB1.CopyTo(MyBWorking, False, False)         'make a copy of the original borings, that always has all the original soil layer data
                SoilModel.SoilZone.AdjustBoringForZones(MyBWorking, i, MyW.RES.x, MySoils, DS.SoilZones)  'now update it for max mines, strengths, etc. - if necessary
                MyBWorking.Nlayers()

                ' Strengths for stage i come from the boring adjusted for that stage's zones.
                SetLeftSideSprings(MyBWorking, i, MyW, MySoils, MyST, UserSoilCode1, DS, Soils, SUPROFS)
            Next

            'turn off those soil springs are are below groundwater
            Dim IP As Integer

            ' Same per-stage activation and submergence pass as the borehole variant, with the
            ' custom water line replacing both water levels.
            For i = 0 To Nst
                IP = MyST(i).LeftSurface.GetUpperBound(0)
                YUW = MyST(i).WaterData.Z 'water elevation at left (Stage.WaterData.z + upper left surcharge y1)
                YUWE = MyST(i).WaterData.PrimaryValue 'water elevation and right (Stage.WaterData.PrimaryValue + lower right surcharge y2)
                If MyST(i).WaterData.UseWaterLine = True Then
                    YUW = MyST(i).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                    YUWE = MyST(i).WaterData.CustomSurface.Y_Surface(MyW.RES.x)
                End If

                y1w = ModMain.Y_SurfaceGeneral(i, MyW.RES.x, DS)


                For INDY = 0 To MyW.NodeCount()
                    If CheckActivationsB = True Then
                        'use soil layer on stage rather than wall springs.. OK? Or not? we can allow springs over groundwater.
                        If MyW.RES.EL(INDY) < y1w Then
                            MyW.ActiveSpringsA(INDY).IsActive(i) = True
                            MyW.ActiveSpringsB(INDY).IsActive(i) = True
                        End If

                        If MyW.RES.EL(INDY) > y1w Then
                            MyW.ActiveSpringsA(INDY).IsActive(i) = False
                            MyW.ActiveSpringsB(INDY).IsActive(i) = False
                        End If

                        If MyW.RES.EL(INDY) = y1w Then
                            MyW.ActiveSpringsA(INDY).IsActive(i) = False
                            MyW.ActiveSpringsB(INDY).IsActive(i) = True
                        End If

                        If MyW.RES.EL(INDY) < y1w Then
                            MyW.PassiveSpringsA(INDY).IsActive(i) = True
                            MyW.PassiveSpringsB(INDY).IsActive(i) = True
                        End If

                        If MyW.RES.EL(INDY) > y1w Then
                            MyW.PassiveSpringsA(INDY).IsActive(i) = False
                            MyW.PassiveSpringsB(INDY).IsActive(i) = False
                        End If

                        If MyW.RES.EL(INDY) = y1w Then
                            MyW.PassiveSpringsA(INDY).IsActive(i) = False
                            MyW.PassiveSpringsB(INDY).IsActive(i) = True
                        End If

                    End If

                    'passive springs acting on left wall side which are below groundwater are submerged, or dried up do to plugged exc side
                    MyW.ActiveSpringsA(INDY).IsSubmerged(i) = False
                    MyW.ActiveSpringsB(INDY).IsSubmerged(i) = False
                    If MyW.RES.EL(INDY) < YUW Then
                        MyW.ActiveSpringsA(INDY).IsSubmerged(i) = True
                        MyW.ActiveSpringsB(INDY).IsSubmerged(i) = True
                    End If

                    'passive springs acting on right wall side which are below groundwater are submerged, or dried up do to plugged exc side
                    MyW.PassiveSpringsA(INDY).IsSubmerged(i) = False
                    MyW.PassiveSpringsB(INDY).IsSubmerged(i) = False
                    If MyW.RES.EL(INDY) < YUWE Then
                        MyW.PassiveSpringsA(INDY).IsSubmerged(i) = True
                        MyW.PassiveSpringsB(INDY).IsSubmerged(i) = True
                    End If

                Next
            Next

        End Sub

    End Class

End Module
