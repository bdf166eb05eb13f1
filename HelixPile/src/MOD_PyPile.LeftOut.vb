' Builds the soil and pile input for a lateral p-y pile analysis. It stores the analysis
' assumptions and stacks soil layers from the top down. Each layer picks up the vertical stress
' where the layer above it ends, and a layer is split where the water table cuts through it. An
' optional Georgiadis pass resets each lower layer's equivalent depth. It then turns the pile
' geometry into elastic or nonlinear sections and fin data, scaling them by the project's unit
' factors. Call inputGeneral and addWaterTable before addSoilLayer, because layer creation reads
' lateralinfo, Waterlevel and gw, and add the layers before ImplementGeorgiadisCorrection.
Imports System.Math
Imports DeepExCloud.ModelExchangeCloudApi.Dto.CollaborationTypes.Hub.Collaboration
Imports DeepExCloud.ModelExchangeCloudApi.Dto.CollaborationTypes.Hub.Collaboration.Prostructures.Consoling
Imports DeepExCloud.ModelExchangeCloudApi.Dto.Project.Consoling
Imports Elegant.Ui
Imports HelixPile.MODsoils
Imports OpenTK.Graphics.OpenGL
Imports System.Linq
Imports CL = DeepExLinkCsharp.Link
Imports Member = DeepExCloud.ModelExchangeCloudApi.Dto.CollaborationTypes.Hub.Collaboration.Member


Partial Module MOD_PyPile
    Partial Public Class PyPile
        Public Zinit As Double
        Public Xf As Double
        Public Yf As Double
        Public Zf As Double
        ''' <summary>
        ''' Layers in the order they were added, top to bottom. Each new layer's starting stress is
        ''' read from the last entry, and ImplementGeorgiadisCorrection assumes that index 0 is the
        ''' top layer.
        ''' </summary>
        Private SoilLayers As New List(Of Layer)
        ''' <summary>
        ''' Sections are appended in build order, and each one receives its own 1-based position as
        ''' its index when it is initialised.
        ''' </summary>
        Private PileSections As New List(Of Section)
        Private PileNodes As New List(Of meshNodePY)
        Private restrictedNodes As New List(Of meshNodePY)
        Private PileElements As New List(Of meshElement)
        Private PYElements As New List(Of meshElement)
        Private PYDashpot As New List(Of meshElement)
        Private PZElements As New List(Of meshElement)
        Private PZDashpot As New List(Of meshElement)
        Private PZPlateElements As New List(Of meshElement)
        Private PZTipPlateElement As New List(Of meshElement)
        Private PointLoads As New List(Of NodeLoad)
        Private PointDynamicLoads As New List(Of NodeLoad)
        Private TrapezoidalLoads As New List(Of trapezoidload)
        Private materials As New List(Of material)
        Private SoilLayersBySTP As New List(Of Layer)
        ''' <summary>
        ''' Taken from pile.Z when non-helical or stone column properties are built.
        ''' </summary>
        Private Lop As Double
        Private IsHelical As Boolean
        Public lateralinfoY As New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
        Private IncludeGeorgiadisCoff As Boolean = False
        Private theta As Single = 0 'Theta is the most critical angle
        Private planAngle As Single = 0
        Private phi As Single = 0
        Private vector As Single

        ''' <summary>
        ''' Compared against layer top and bottom values, where a larger value lies higher, to
        ''' decide which layers are submerged.
        ''' </summary>
        Private Waterlevel As Single
        ''' <summary>
        ''' Start and end lengths of the zone with an external pipe or RC, with the start fixed at 0
        ''' by linearPiles.
        ''' </summary>
        Private externalS As Single
        ''' <summary>
        ''' Set only when an external RC section has a concrete-only length greater than zero.
        ''' </summary>
        Private LrcONLY As Single = 0
        Private externalF As Single
        Private groutS As Single
        Private groutF As Single
        ''' <summary>
        ''' Set to 1 when external pipe or shaft grouting data was recorded, and left at 0
        ''' otherwise.
        ''' </summary>
        Private hasexternal As Integer = 0
        Private hasgrouting As Integer = 0
        Private UseSoilPropertiesFromStressPoints As Boolean = False

        Private isprestressed As Boolean = False

        'Fins Check
        Private HasFINS As Boolean = False
        ''' <summary>
        ''' Fin angle in degrees, taken only from a helical section's fin and reset to 0 for every
        ''' pile.
        ''' </summary>
        Private FINstartTHETA As Double = 0
        ''' <summary>
        ''' Kept parallel to LSTARTFIN, so entry i of each list describes the same fin, because both
        ''' are appended together.
        ''' </summary>
        Private MyFINS As New List(Of PileFinModule.PileFinConfiguration)
        Private LSTARTFIN As New List(Of Double)

        ''' <summary>
        ''' Single-assumption form. lateralinfo holds assum itself, lateralinfoY receives a copy
        ''' through assum.Copy, and AnalysisType is written only to lateralinfo after that copy has
        ''' been made.
        ''' </summary>
        Public Sub inputGeneral(assum As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, LatAnalysisType As Integer)
            lateralinfo = assum
            assum.Copy(lateralinfoY)
            lateralinfo.AnalysisType = LatAnalysisType
            ' The SPT/CPT estimation flag comes from the assumptions passed in.
            UseSoilPropertiesFromStressPoints = assum.EstimatePropertiesFromSPTOrCPT
        End Sub
        ''' <summary>
        ''' Separate assumptions for each direction. Only the X assumptions get the analysis type
        ''' and supply the SPT/CPT flag.
        ''' </summary>
        Public Sub inputGeneral(assumX As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, assumY As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, LatAnalysisType As Integer)
            lateralinfo = assumX
            lateralinfoY = assumY
            lateralinfo.AnalysisType = LatAnalysisType
            UseSoilPropertiesFromStressPoints = assumX.EstimatePropertiesFromSPTOrCPT
        End Sub
        Public Sub georgiadisCoeff(ENABLE)
            IncludeGeorgiadisCoff = ENABLE
        End Sub
        ''' <summary>
        ''' Must run before addSoilLayer, which reads Waterlevel and passes gw into every layer. The
        ''' water unit weight is scaled by ConvG.
        ''' </summary>
        Public Sub addWaterTable(h, gwater)
            Waterlevel = h
            gw = MOD_3D_Project.GeneralInfo.ConvG * gwater
        End Sub
        ''' <summary>
        ''' Appends one or two layers for the span zinit..zend, where zinit is the higher value.
        ''' Example: zinit 10, zend 4, Waterlevel 7 gives a dry layer 10..7, then a submerged layer
        ''' 7..4 that starts from the dry layer's bottom stress.
        ''' </summary>
        Public Sub addSoilLayer(ByRef soil1 As EarthPressure.SoilLayer2, zinit As Single, zend As Single)

            Dim sigo As Single
            ' The first layer starts from zero vertical stress and fixes Depth0, the surface
            ' reference that every later layer copies into SurfaceDepth.
            If SoilLayers.Count = 0 Then
                sigo = 0.0
                Depth0 = zinit
            End If
            ' Later layers continue from the bottom stress of the previous layer, so the order of
            ' calls must go down the profile.
            If SoilLayers.Count <> 0 Then
                sigo = SoilLayers(SoilLayers.Count - 1).BottomStress()
            End If

            ' The water table lies strictly inside the layer, so it is split at Waterlevel. The
            ' lower part starts from the upper part's bottom stress, not from sigo.
            If Waterlevel < zinit And Waterlevel > zend Then
                addselectedsoil(soil1, zinit, Waterlevel, sigo, False)
                SoilLayers(SoilLayers.Count - 1).SurfaceDepth = Depth0
                addselectedsoil(soil1, Waterlevel, zend, SoilLayers(SoilLayers.Count - 1).BottomStress(), True)
                SoilLayers(SoilLayers.Count - 1).SurfaceDepth = Depth0
                Exit Sub
            End If

            ' With no split, the whole layer counts as submerged when its top is at or below the
            ' water table.
            If zinit <= Waterlevel Then
                addselectedsoil(soil1, zinit, zend, sigo, True)
                SoilLayers(SoilLayers.Count - 1).SurfaceDepth = Depth0
            Else
                addselectedsoil(soil1, zinit, zend, sigo, False)
                SoilLayers(SoilLayers.Count - 1).SurfaceDepth = Depth0
            End If
        End Sub
        Public Sub clearSoilLayers()
            SoilLayers.Clear()
        End Sub
        ''' <summary>
        ''' Chooses the p-y layer class from soil.PYmodel and feeds it the soil data. Strengths are
        ''' scaled by ConvC, unit weight by ConvG and kReese by ConvFSub. A PYmodel value outside 0
        ''' to 6 adds no layer.
        ''' </summary>
        Public Sub addselectedsoil(ByRef soil As EarthPressure.SoilLayer2, zinit As Single, zend As Single, stressV As Single, isUnderwater As Boolean)
            Dim conc As Double = MOD_3D_Project.GeneralInfo.ConvC
            Dim convg = MOD_3D_Project.GeneralInfo.ConvG
            Dim convFSub = MOD_3D_Project.GeneralInfo.ConvFSub
            ' The code maps models as follows: 0 SandAPI, 1 SandReese, 2 siltReese, 3
            ' StiffClayReeseNW, 4 StiffClayReeseW, 5 weakRockReese, 6 ClayMatlock.
            Select Case soil.PYmodel
                Case 0
                    SoilLayers.Add(New SandAPI())
                    SoilLayers(SoilLayers.Count - 1).UnderWater = isUnderwater
                    SoilLayers(SoilLayers.Count - 1).inputSandAPI(gw, zinit, zend, soil.FrictionAngle, stressV, soil.UnitWeightTotal * convg, lateralinfo.IsCyclicLoading, soil.kReese * convFSub)
                Case 6
                    SoilLayers.Add(New ClayMatlock())
                    SoilLayers(SoilLayers.Count - 1).UnderWater = isUnderwater
                    SoilLayers(SoilLayers.Count - 1).inputClayMatlock(gw, zinit, zend, soil.UndrainedShearStrength * conc, stressV, soil.UnitWeightTotal * convg, 0.5, soil.e50, lateralinfo.IsCyclicLoading)
                Case 1
                    SoilLayers.Add(New SandReese())
                    SoilLayers(SoilLayers.Count - 1).UnderWater = isUnderwater
                    SoilLayers(SoilLayers.Count - 1).inputSandReese(gw, zinit, zend, soil.FrictionAngle, stressV, soil.UnitWeightTotal * convg, lateralinfo.IsCyclicLoading, soil.kReese * convFSub)
                Case 2
                    SoilLayers.Add(New siltReese())
                    SoilLayers(SoilLayers.Count - 1).UnderWater = isUnderwater
                    SoilLayers(SoilLayers.Count - 1).inputSiltReese(gw, zinit, zend, soil.FrictionAngle, soil.Cohesion * conc, stressV, soil.UnitWeightTotal * convg, lateralinfo.IsCyclicLoading, soil.kReese * convFSub)
                Case 5
                    SoilLayers.Add(New weakRockReese())
                    SoilLayers(SoilLayers.Count - 1).UnderWater = isUnderwater
                    SoilLayers(SoilLayers.Count - 1).inputweakRockReese(gw, zinit, zend, soil.RockQu, stressV, soil.UnitWeightTotal * convg, soil.ElasticModulus, 0, 0.0005)
                Case 4
                    SoilLayers.Add(New StiffClayReeseW())
                    SoilLayers(SoilLayers.Count - 1).UnderWater = isUnderwater
                    SoilLayers(SoilLayers.Count - 1).inputStiffClayW(gw, zinit, zend, soil.UndrainedShearStrength * conc, stressV, soil.UnitWeightTotal * convg, soil.e50, lateralinfo.IsCyclicLoading)
                Case 3
                    SoilLayers.Add(New StiffClayReeseNW())
                    SoilLayers(SoilLayers.Count - 1).UnderWater = isUnderwater
                    SoilLayers(SoilLayers.Count - 1).inputStiffClayNW(gw, zinit, zend, soil.UndrainedShearStrength * conc, stressV, soil.UnitWeightTotal * convg, 0.5, soil.e50, lateralinfo.IsCyclicLoading, lateralinfo.NoCycles)
                Case Else
                    Exit Sub
            End Select

        End Sub
        ''' <summary>
        ''' Needs at least one layer, because it reads SoilLayers(0) directly. The top layer stays
        ''' unchanged, and each lower layer gets a GeostaticZ shift.
        ''' </summary>
        Public Sub ImplementGeorgiadisCorrection(ZgroundTop As Double)
            'this basically takes the ZgroundTop value and
            'iterates from this point down to determine  "zgeor" according to the paper "Single Piles in Sand Subjected to Lateral Loading and Reese criterion"
            'Theodoros Georgiadis
            Dim RultT As Double
            Dim mirror As Double = 1.0
            'First determine the Rultimate for the top layer
            RultT = SoilLayers(0).Rult(ZgroundTop, SoilLayers(0).EndDepth, mirror, 0, 40.0)

            '' then just go through the subsequent layers
            Dim hTemp As Double
            ' For each lower layer, newtonRapshon returns a depth hTemp against the accumulated
            ' resistance. GeostaticZ is hTemp minus the layer top's offset from ZgroundTop.
            ' Example: offset -3 and hTemp -5 give GeostaticZ -2.
            For ii = 1 To SoilLayers.Count - 1
                hTemp = SoilLayers(ii).newtonRapshon(SoilLayers(ii).StartDepth - ZgroundTop, RultT, mirror)
                SoilLayers(ii).GeostaticZ = hTemp - (SoilLayers(ii).StartDepth - ZgroundTop)
                ' Resets the shift to 0 when adding it to the layer top's offset from SurfaceDepth
                ' gives a positive value. Example: -2 plus (7 - 10) is -5, so the shift is kept.
                If (SoilLayers(ii).GeostaticZ + (SoilLayers(ii).StartDepth - SoilLayers(ii).SurfaceDepth)) > 0 Then SoilLayers(ii).GeostaticZ = 0
                If Double.IsInfinity(SoilLayers(ii).GeostaticZ) Then SoilLayers(ii).GeostaticZ = 0   ' in the case in wich one layer is rock then the layer under it from the newtonRapshon will have -inf or +inf
                If Double.IsNaN(SoilLayers(ii).GeostaticZ) Then SoilLayers(ii).GeostaticZ = 0
                ' The total grows by this layer's full-span resistance before the next layer is
                ' solved, so each layer is matched against everything above it.
                RultT = RultT + SoilLayers(ii).Rult(SoilLayers(ii).StartDepth, SoilLayers(ii).EndDepth, mirror, 0, 40.0)
            Next

        End Sub
        ''' <summary>
        ''' Resets the fin state and the inclination on every call. It then branches on GeneralType:
        ''' 0 builds non-helical properties with any number of fins, 1 builds helical properties
        ''' with at most one section fin, and 2 builds stone column properties. Any other type adds
        ''' no sections.
        ''' </summary>
        Public Sub addPileProperties(ByRef section As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile, RES As MOD_HelicalPileResults.HelicalPileResults)
            'this sub adds the pile config and get the entire set of properties
            'theta is the pile teheta that is accoring to the critical inclination angle or Heavier sections for torsion based known as thetaCr.
            IsHelical = pile.IsHelical
            ' Example: a pile angle of 90 gives a theta of 0.
            theta = pile.Angle - 90.0
            planAngle = pile.AnglePlan
            MyFINS = New List(Of PileFinModule.PileFinConfiguration)
            LSTARTFIN = New List(Of Double)
            HasFINS = False
            FINstartTHETA = 0.0
            Dim PileLength As Double = pile.GetLength
            Select Case pile.GeneralType
                Case = 0 'iSELEMENT_CLASS_PILE
                    NonHelicalProperties(pile)
                    For Each fin As PileFinModule.PileFinArrangement In pile.MyFins
                        ' Fins are matched to project configurations by tag, and a negative index
                        ' means no match was found, so the fin is skipped.
                        Dim Index As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, fin.ConfigTag)
                        If Index >= 0 Then
                            Dim lsia As Double = fin.GetLstart(PileLength, 0.0#)
                            ' A fin is stored as a cloned configuration only when its start length
                            ' is zero or more. HasFINS is still set for any matched tag.
                            If lsia >= 0.0 Then
                                MyFINS.Add(MOD_3D_Project.Project3D.PileFinConfigs(Index).Clone(False))
                                LSTARTFIN.Add(lsia)
                            End If
                            HasFINS = True
                        End If
                    Next

                Case = 1 'iSELEMENT_CLASS_HELICALPILE
                    helicalProperties(section, pile)
                    Dim Index As Integer
                    If section.HasFins Then
                        Index = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, section.MyFin.ConfigTag)
                        If Index >= 0 Then
                            FINstartTHETA = section.MyFin.THETA_DEG
                            Dim LstartFin As Double = section.MyFin.GetLstart(PileLength, 0.0#)
                            If LstartFin >= 0 Then
                                MyFINS.Add(MOD_3D_Project.Project3D.PileFinConfigs(Index).Clone(False))
                                Me.LSTARTFIN.Add(LstartFin)
                            End If
                            HasFINS = True
                        End If
                    End If
                Case = 2 'iSELEMENT_CLASS_STONECOLUMN
                    If lateralinfo.NonLinearPile Then
                        StoneColumnPropertiesNonLinear(pile, RES)
                    Else
                        StoneColumnProperties(pile)
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' lateralinfo must already be set, because NonLinearPile chooses between the nonlinear and
        ''' the elastic section builders.
        ''' </summary>
        Public Sub helicalProperties(ByRef section As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile)

            If lateralinfo.NonLinearPile Then
                nonlinearpiles(section, pile)
            Else
                linearPiles(section, pile)
            End If
        End Sub
        ''' <summary>
        ''' Sets Lop and Li first, so that both branches work from the pile's own segments.
        ''' </summary>
        Public Sub NonHelicalProperties(ByRef pile As MOD_Helical.Helical_Pile)
            Dim atemp As Double
            Lop = pile.Z
            Li = pile.Li
            If lateralinfo.NonLinearPile Then
                nonlinearpilesNH(pile)
            Else
                ' Adds one elastic section for each Li segment, taken from the non-helical section
                ' library by the segment's NonHelicalIndex. Igeo, Bgeo and A are the square, first
                ' and fourth powers of ConvDX.
                For ii = 1 To Li.Count
                    Dim A As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 4
                    Dim Igeo As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 2
                    Dim Bgeo As Double = MOD_3D_Project.GeneralInfo.ConvDX
                    ' Modulus factor: unit systems 1, 3 and 5 use 1/ConvDX², and every other
                    ' system uses ConvE.
                    If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                        atemp = (1.0 / (MOD_3D_Project.GeneralInfo.ConvDX ^ 2))
                    Else
                        atemp = MOD_3D_Project.GeneralInfo.ConvE
                    End If
                    PileSections.Add(ModMain.NonHelicalSections(Li(ii - 1).NonHelicalIndex).getElasticSection(ii - 1, Igeo, Bgeo, atemp, A))
                Next

            End If
        End Sub
        ''' <summary>
        ''' Adds one elastic section per Li segment, built from a stone column named after the
        ''' segment number, such as "1gc" for the first one. The column diameter is scaled by
        ''' ConvLD.
        ''' </summary>
        Public Sub StoneColumnProperties(ByRef pile As MOD_Helical.Helical_Pile)
            Dim atemp As Double
            Lop = pile.Z
            Li = pile.Li
            For ii = 1 To Li.Count
                Dim A As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 4
                Dim Igeo As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 2
                Dim Bgeo As Double = MOD_3D_Project.GeneralInfo.ConvDX
                If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                    atemp = (1.0 / (MOD_3D_Project.GeneralInfo.ConvDX ^ 2))
                Else
                    atemp = MOD_3D_Project.GeneralInfo.ConvE
                End If

                atemp = 1.0
                Dim Z As New GeotextileStoneCol(ii & "gc")
                Z.SectionId = Li(ii - 1).NonHelicalIndex
                Z.Diameter = MOD_3D_Project.Project3D.StoneColumnSections(Z.SectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.ConvLD

                PileSections.Add(Z.getElasticSection(ii - 1, Igeo, Bgeo, atemp, A, False))
            Next

        End Sub

        ''' <summary>
        ''' Needs RES to hold at least one stress point. Each segment passes the first stress
        ''' point's PYpileSTR entry and a fixed two-point response to StoneCirSectionNH.
        ''' </summary>
        Public Sub StoneColumnPropertiesNonLinear(ByRef pile As MOD_Helical.Helical_Pile, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)
            Lop = pile.Z
            Li = pile.Li
            For ii = 1 To Li.Count
                Dim Z As New GeotextileStoneCol(ii & "gc")
                Z.SectionId = Li(ii - 1).NonHelicalIndex
                Z.Diameter = MOD_3D_Project.Project3D.StoneColumnSections(Z.SectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.ConvLD
                'The code below is modified to take into account the downdrag
                'IF downdrag The Caller of :StoneColPyPile  shuold supply a zero force
                Dim ASAP As MOD_HelicalPileResults.PYresponse = RES.StressPoints(0).PYpileSTR(ii)
                Dim TEMPFORCE As New MOD_HelicalPileResults.PYresponse
                TEMPFORCE.P = {10.0, 11.0}
                TEMPFORCE.y = {1, 100}
                StoneCirSectionNH(pile, pile.Li(ii - 1).NonHelicalIndex, MOD_3D_Project.Project3D.StoneColumnSections(Z.SectionId).Diameter * MOD_3D_Project.Project3D.GeneralInfo.ConvLD, TEMPFORCE, ASAP)
            Next
        End Sub
        ''' <summary>
        ''' Clears only the sections. Fin lists are reset by addPileProperties, and the grout or
        ''' external zone values are overwritten only when linearPiles finds those features.
        ''' </summary>
        Public Sub clearPileProperties()
            PileSections.Clear()
        End Sub
        ''' <summary>
        ''' Elastic sections are appended in a fixed order: bare shaft (type 0), then grouted shaft
        ''' (2), then external pipe (3) or external RC (5, plus 6 when LrcONLY &gt; 0), then
        ''' combined external and grout. A is the modulus factor and A4 the fourth-power length
        ''' factor.
        ''' </summary>
        Public Sub linearPiles(ByRef section As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile)

            Dim A As Double
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Or MOD_3D_Project.GeneralInfo.UnitSystem = 5 Or MOD_3D_Project.GeneralInfo.UnitSystem = 3 Then
                A = (1.0 / (MOD_3D_Project.GeneralInfo.ConvDX ^ 2))
            Else
                A = MOD_3D_Project.GeneralInfo.ConvE
            End If
            Dim A4 As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 4
            Dim Igeo As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 2
            Dim Bgeo As Double = MOD_3D_Project.GeneralInfo.ConvDX
            'First create the helical section
            Dim str As New ElasticSection
            str.GENERAL_TYPE = 0
            PileSections.Add(str)
            ' The mass-like argument is the steel area times the steel unit weight from
            ' ModMain.Steel(0).g, divided by Water.Height times ConvG. The section diameter Dp is
            ' used for both widths.
            PileSections(PileSections.Count - 1).inputElastic(PileSections.Count, section.A * Igeo, section.E * A, section.I * A4, section.I * A4, (section.A * Igeo * ModMain.Steel(0).g) / (MOD_3D_Project.DesignSections(0).Water.Height * MOD_3D_Project.DesignSections(0).ProjectInfo.ConvG), section.Dp * Bgeo, section.Dp * Bgeo)


            '''''''Then the grouted shaft of the pile if "ANY" Notes: Helical pipe has to be grouted
            If pile.ShaftIsGrouted Then
                ' The grouted zone starts at Lfree and ends at Lfree + Lfix - ShaftGrout_Offset.
                groutS = pile.Lfree
                groutF = pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset
                hasgrouting = 1
                ' Grout is transformed by the ratio Ec/E. Example: with Ec/E = 0.15 and a diameter
                ' of 0.2, the added area is 0.15 × π × 0.04 / 4 ≈ 0.00471.
                Dim grA As Double = (section.Ec / section.E) * PI * pile.ShaftGroutDiameter ^ 2 / 4.0
                Dim grI As Double = (section.Ec / section.E) * PI * pile.ShaftGroutDiameter ^ 4 / 64.0

                Dim strg As New ElasticSection
                strg.GENERAL_TYPE = 2
                PileSections.Add(strg)
                ' The width is the larger of the pipe diameter and the grout diameter.
                PileSections(PileSections.Count - 1).inputElastic(PileSections.Count, (section.A + grA) * Igeo, section.E * A, (section.I + grI) * A4, (section.I + grI) * A4, ((section.A * Igeo * ModMain.Steel(0).g + grA * Igeo * ModMain.Concrete(0).g)) / (MOD_3D_Project.DesignSections(0).Water.Height * MOD_3D_Project.DesignSections(0).ProjectInfo.ConvG), Math.Max(section.Dp, pile.ShaftGroutDiameter) * Bgeo, Math.Max(section.Dp, pile.ShaftGroutDiameter) * Bgeo)
            End If
            'First create the external pipe of the pile
            If (section.HasExternalPipe) Then
                externalS = 0 ' for now always start from the bottom this MIGHT change
                externalF = pile.Lexternal
                hasexternal = 1
                Dim strtP As New ElasticSection
                strtP.GENERAL_TYPE = 3
                PileSections.Add(strtP)

                PileSections(PileSections.Count - 1).inputElastic(PileSections.Count, (section.A + section.ExternalPipe.A) * Igeo, section.E * A, (section.I + section.ExternalPipe.I) * A4, (section.I + section.ExternalPipe.I) * A4, ((section.A + section.ExternalPipe.A) * Igeo * ModMain.Steel(0).g) / (MOD_3D_Project.DesignSections(0).Water.Height * MOD_3D_Project.DesignSections(0).ProjectInfo.ConvG), section.ExternalPipe.Dp * Bgeo, section.ExternalPipe.Dp * Bgeo)
            ElseIf (section.HasExternalRC) Then
                externalS = 0 ' for now always start from the bottom this MIGHT change
                externalF = pile.Lexternal
                Dim RC = section.RC
                ' The concrete area and inertia are transformed by the concrete E divided by the
                ' pile E, then added to the steel values.
                Dim AEQCON As Double = ModMain.Concrete(RC.ConcMatIndex).E / section.E * RC.Area
                Dim IEQCON As Double = ModMain.Concrete(RC.ConcMatIndex).E / section.E * RC.Return_Ixx(False, MOD_3D_Project.DesignSections(0).ProjectInfo)
                Dim strRC As New ElasticSection
                strRC.GENERAL_TYPE = 5
                PileSections.Add(strRC)

                PileSections(PileSections.Count - 1).inputElastic(PileSections.Count, (AEQCON + section.A + RC.Area) * Igeo, section.E * A, (IEQCON + section.I + section.ExternalPipe.I) * A4, IEQCON + section.I + RC.Return_Ixx(False, MOD_3D_Project.DesignSections(0).ProjectInfo) * A4, ((section.A + RC.Area) * Igeo * ModMain.Steel(0).g + AEQCON * Igeo * ModMain.Concrete(RC.ConcMatIndex).g) / (MOD_3D_Project.DesignSections(0).Water.Height * MOD_3D_Project.DesignSections(0).ProjectInfo.ConvG), RC.Height * Bgeo, RC.Height * Bgeo)
                If pile.LrcONLY > 0 Then


                    ' An extra concrete-only section (type 6) uses the concrete E rather than the
                    ' pile E.
                    LrcONLY = pile.LrcONLY
                    Dim strtP2 As New ElasticSection
                    strtP2.GENERAL_TYPE = 6
                    Dim Temp = RC.Return_Ixx(False, MOD_3D_Project.DesignSections(0).ProjectInfo) * A4
                    PileSections.Add(strtP2)
                    PileSections(PileSections.Count - 1).inputElastic(PileSections.Count, (RC.Area) * Igeo, ModMain.Concrete(RC.ConcMatIndex).E * A, Temp, Temp, (RC.Area * Igeo * ModMain.Concrete(RC.ConcMatIndex).g) / (MOD_3D_Project.DesignSections(0).Water.Height * MOD_3D_Project.DesignSections(0).ProjectInfo.ConvG), RC.Height * Bgeo, RC.Height * Bgeo)
                End If

            End If
            ' Runs after the external block, so the combined section is always the last one added.
            If (section.HasExternalPipe And pile.ShaftIsGrouted) Then
                Dim grA As Double = (section.Ec / section.E) * PI * pile.ShaftGroutDiameter ^ 2 / 4.0
                Dim grI As Double = (section.Ec / section.E) * PI * pile.ShaftGroutDiameter ^ 4 / 64.0

                Dim strtC As New ElasticSection
                PileSections.Add(strtC)
                strtC.GENERAL_TYPE = 4
                PileSections(PileSections.Count - 1).inputElastic(PileSections.Count, (grA + section.A + section.ExternalPipe.A) * Igeo, section.E * A, (grI + section.I + section.ExternalPipe.I) * A4, (grI + section.I + section.ExternalPipe.I) * A4, ((section.A + section.ExternalPipe.A) * Igeo * ModMain.Steel(0).g + grA * Igeo * ModMain.Concrete(0).g) / (MOD_3D_Project.DesignSections(0).Water.Height * MOD_3D_Project.DesignSections(0).ProjectInfo.ConvG), Math.Max(pile.ShaftGroutDiameter, section.ExternalPipe.Dp) * Bgeo, Math.Max(pile.ShaftGroutDiameter, section.ExternalPipe.Dp) * Bgeo)
            ElseIf (section.HasExternalRC And pile.ShaftIsGrouted) Then

                Dim RC = section.RC
                Dim grA As Double = ModMain.Concrete(RC.ConcMatIndex).E / section.E * PI * RC.Area
                Dim grI As Double = ModMain.Concrete(RC.ConcMatIndex).E / section.E * PI * RC.Return_Ixx(False, MOD_3D_Project.DesignSections(0).ProjectInfo)
                Dim strtC As New ElasticSection
                PileSections.Add(strtC)
                PileSections(PileSections.Count - 1).inputElastic(PileSections.Count, (grA + section.A + RC.Area) * Igeo, section.E * A, (grI + section.I + section.ExternalPipe.I) * A4, grI + section.I + RC.Return_Ixx(False, MOD_3D_Project.DesignSections(0).ProjectInfo) * A4, ((section.A + RC.Area) * Igeo * ModMain.Steel(0).g + grA * Igeo * ModMain.Concrete(RC.ConcMatIndex).g) / (MOD_3D_Project.DesignSections(0).Water.Height * MOD_3D_Project.DesignSections(0).ProjectInfo.ConvG), RC.Height * Bgeo, RC.Height * Bgeo)
            End If

        End Sub
        ''' <summary>
        ''' SectionType chooses the nonlinear builder: 0 steel pipe, 1 square solid, 2 square
        ''' hollow. Any other value adds nothing.
        ''' </summary>
        Public Sub nonlinearpiles(ByRef section As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile)
            Select Case section.SectionType
                Case = 0
                    steelPipeInput(section, pile)
                Case = 2
                    squareHollowInput(section, pile)
                Case = 1
                    squareSolidInput(section, pile)
            End Select
        End Sub

    End Class
End Module
