Partial Module PileAnalysisModule2

    Partial Public Class PileModel

        ' HelicalAnchor.SectionType as the twin nonlinearpiles (MOD_PyPile) reads it: 0 steel pipe,
        ' 2 square hollow, 1 square solid.
        Private Enum zerZeroPile
            Circular = 0
            Square_Solid = 1
            Square_Hollow = 2
        End Enum
        ' The lateral analysis types the model writer branches on, as the twin ModelTcl (MOD_PyPile.4)
        ' numbers them: 0 static loads, 1 pushover.
        Private Enum AnalysisType
            [Static] = 0
            Pushover = 1
        End Enum

        Public CenterX As Double
        Public FinalDepth As Double

        ''' <summary>
        ''' Soil layers in the order addSoilLayer creates them; ImplementGeorgiadisCorrection walks
        ''' this list and accumulates resistance from one entry to the next, so the order must
        ''' follow the soil profile.
        ''' </summary>
        Private _layers As New List(Of Layer)

        Private _sections As New List(Of Section)
        Public Nodes As New List(Of meshNodePY)
        Private FixedNodes As New List(Of meshNodePY)
        Private Elements As New List(Of ElementRecord)
        Private SecondaryItems As New List(Of ElementRecord)
        Private _connections As New List(Of ElementRecord)
        Private SoilElements As New List(Of ElementRecord)

        Private _fixities As New List(Of ElementRecord)
        Private BeamElements As New List(Of ElementRecord)
        Private FiberSections As New List(Of ElementRecord)
        Private PointLoads As New List(Of NodeLoad)
        Private ImposedLoads As New List(Of NodeLoad)
        Private _trapezoidLoads As New List(Of trapezoidload)
        Private _materials As New List(Of material)
        Private NodeLayers As New List(Of Layer)
        ''' <summary>
        ''' _topDepth takes pile.Z whenever the non-helical or stone column properties are built;
        ''' IsActive takes pile.IsHelical in addPileProperties.
        ''' </summary>
        Private _topDepth As Double, IsActive As Boolean
        ''' <summary>
        ''' Holds the second set of assumptions. One inputGeneral overload passes it to the first
        ''' set's Copy method; the other replaces it with the caller's object.
        ''' </summary>
        Public SecondaryResults As New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions

        ''' <summary>
        ''' Set in addPileProperties to pile.Angle minus a resource constant, so it depends on the
        ''' pile's inclination and not on the absolute angle alone.
        ''' </summary>
        Private theta As Single
        Private SpacingSetting As Single
        Private ProjectOffset As Single
        Private AuxiliaryLength As Single
        ''' <summary>
        ''' Set by addWaterTable to info.Gap times the water density, and passed as the first
        ''' argument to every layer input call in addselectedsoil. addWaterTable must therefore run
        ''' before the soil layers are added.
        ''' </summary>
        Private MaxVtopShear As Single
        Private MaxMtop As Single
        Private LrcONLY As Single
        Private _externalLength As Single
        ''' <summary>
        ''' _freeLength and _groutedLength are set only when linearPiles finds a grouted shaft;
        ''' otherwise they keep their earlier values.
        ''' </summary>
        Private _freeLength As Single
        Private _groutedLength As Single
        Private StepCount, SubStepCount As Integer
        Private IsShallow As Boolean
        Private _computedFlag As Boolean
        Private Depth As Double
        Private ReferenceRatio As Single
        Private _finsApplied As Boolean
        Private _finAngle As Double
        ''' <summary>
        ''' _finConfigs and _finLengths are parallel lists: addPileProperties appends to both in the
        ''' same step, so entry k of one matches entry k of the other.
        ''' </summary>
        Private _finConfigs As List(Of PileFinModule.PileFinConfiguration)
        Private _finLengths As List(Of Double)
        ''' <summary>
        ''' Loads the default angles, counters and flags from BinaryResources and starts with empty
        ''' fin lists, so a model that never receives a pile still has usable fin state.
        ''' </summary>
        Public Sub New()
            ExportFlag = BinaryResources.GetInt(1)
            theta = BinaryResources.GetFloat(20)
            _rotationAngle = BinaryResources.GetFloat(20)
            SpacingSetting = BinaryResources.GetFloat(20)
            LrcONLY = BinaryResources.GetFloat(20)
            StepCount = BinaryResources.GetInt(1)
            SubStepCount = BinaryResources.GetInt(1)
            IsShallow = BinaryResources.GetInt(1)
            _computedFlag = BinaryResources.GetInt(1)

            _finsApplied = BinaryResources.GetInt(1)
            _finAngle = BinaryResources.GetDouble(8)
            _finConfigs = New List(Of PileFinModule.PileFinConfiguration)
            _finLengths = New List(Of Double)

        End Sub
        ''' <summary>
        ''' Must run before addselectedsoil and addPileProperties, which read
        ''' PrimaryResults.IsCyclicLoading, NoCycles and NonLinearPile. The analysis type is written
        ''' onto the primary object that was passed in. IsShallow follows the SPT/CPT estimation
        ''' flag.
        ''' </summary>
        Public Sub inputGeneral(ByVal settings As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByVal analysisType As Integer)
            PrimaryResults = settings
            settings.Copy(SecondaryResults)
            PrimaryResults.AnalysisType = analysisType
            IsShallow = settings.EstimatePropertiesFromSPTOrCPT
        End Sub

        ''' <summary>
        ''' Same as the other overload, except that the caller supplies the second set of
        ''' assumptions directly instead of having it produced with Copy.
        ''' </summary>
        Public Sub inputGeneral(ByVal primary As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByVal secondary As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByVal analysisType As Integer)
            PrimaryResults = primary
            SecondaryResults = secondary
            PrimaryResults.AnalysisType = analysisType
            IsShallow = primary.EstimatePropertiesFromSPTOrCPT
        End Sub

        ''' <summary>
        ''' The parameter has no type, so it arrives as Object and is converted when it is stored in
        ''' ExportFlag.
        ''' </summary>
        Public Sub georgiadisCoeff(ByVal value)
            ExportFlag = value
        End Sub

        ''' <summary>
        ''' The water level stored here is what addSoilLayer compares each layer's top and bottom
        ''' against, so this call has to come first for any layer to be split. info is only read.
        ''' </summary>
        Public Sub addWaterTable(ByVal waterLevel As Double, ByVal waterDensity As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)
            _verticalOffset = waterLevel
            MaxVtopShear = info.Gap * waterDensity
        End Sub

        ''' <summary>
        ''' Turns one soil layer into one or two model layers. When the stored water level lies
        ''' strictly between top and bottom, the layer is split there. Each piece starts from the
        ''' BottomStress of a layer already in the list, so vertical stress builds up through the
        ''' profile.
        ''' </summary>
        Public Sub addSoilLayer(ByRef soil As EarthPressure.SoilLayer2, ByVal top As Single, ByVal bottom As Single)
            Dim startStress As Single
            ' An Integer compared with Nothing compares with 0, so this branch runs only for the
            ' first layer. It fixes the starting stress and makes GroundLevel the first layer's
            ' top.
            If _layers.Count = Nothing Then
                startStress = BinaryResources.GetFloat(20)
                GroundLevel = top
            End If
            If _layers.Count <> Nothing Then startStress = _layers(_layers.Count - BinaryResources.GetInt(0)).BottomStress
            ' Example: top 10, bottom 4, water level 7 gives two layers, 10 to 7 and 7 to 4. The
            ' second starts at the first one's BottomStress and receives a different resource flag
            ' value for underWater.
            If _verticalOffset < top And _verticalOffset > bottom Then
                addselectedsoil(soil, top, _verticalOffset, startStress, BinaryResources.GetInt(1))
                ' Every new layer gets SurfaceDepth = GroundLevel. ImplementGeorgiadisCorrection
                ' uses StartDepth minus SurfaceDepth to cap GeostaticZ.
                _layers(_layers.Count - BinaryResources.GetInt(0)).SurfaceDepth = GroundLevel
                addselectedsoil(soil, _verticalOffset, bottom, _layers(_layers.Count - BinaryResources.GetInt(0)).BottomStress, BinaryResources.GetInt(0))
                _layers(_layers.Count - BinaryResources.GetInt(0)).SurfaceDepth = GroundLevel
            ElseIf top <= _verticalOffset Then
                addselectedsoil(soil, top, bottom, startStress, BinaryResources.GetInt(0))
                _layers(_layers.Count - BinaryResources.GetInt(0)).SurfaceDepth = GroundLevel
            Else
                addselectedsoil(soil, top, bottom, startStress, BinaryResources.GetInt(1))
                _layers(_layers.Count - BinaryResources.GetInt(0)).SurfaceDepth = GroundLevel
            End If
        End Sub
        Public Sub clearSoilLayers()
            _layers.Clear()
        End Sub
        ''' <summary>
        ''' PYmodel picks the p-y curve class: 0 SandAPI, 1 SandReese, 2 siltReese, 3
        ''' StiffClayReeseNW, 4 StiffClayReeseW, 5 weakRockReese, 6 ClayMatlock. Any other value
        ''' adds no layer, and the caller's indexing of the list's end then refers to an older
        ''' layer.
        ''' </summary>
        Public Sub addselectedsoil(ByRef soil As EarthPressure.SoilLayer2, ByVal top As Single, ByVal bottom As Single, ByVal startStress As Single, ByVal underWater As Boolean)
            ' Unit factors from GeneralInfo: w scales undrained strength and cohesion, v scales
            ' total unit weight, and ad scales the kReese modulus.
            Dim strengthUnit As Double = CountryLookup.GeneralInfo.w
            Dim weightUnit As Double = CountryLookup.GeneralInfo.v
            Dim modulusUnit As Double = CountryLookup.GeneralInfo.ad
            Select Case soil.PYmodel
                Case 0
                    _layers.Add(New SandAPI)
                    ' UnderWater is set on the new object before its input method runs, so each
                    ' input call reads the flag already in place.
                    _layers(_layers.Count - BinaryResources.GetInt(0)).UnderWater = underWater
                    _layers(_layers.Count - BinaryResources.GetInt(0)).inputSandAPI(MaxVtopShear, top, bottom, soil.FrictionAngle, startStress, soil.UnitWeightTotal * weightUnit, PrimaryResults.IsCyclicLoading, soil.kReese * modulusUnit)
                Case 6
                    _layers.Add(New ClayMatlock)
                    _layers(_layers.Count - BinaryResources.GetInt(0)).UnderWater = underWater
                    _layers(_layers.Count - BinaryResources.GetInt(0)).inputClayMatlock(MaxVtopShear, top, bottom, soil.UndrainedShearStrength * strengthUnit, startStress, soil.UnitWeightTotal * weightUnit, BinaryResources.GetDouble(17), soil.e50, PrimaryResults.IsCyclicLoading)
                Case 1
                    _layers.Add(New SandReese)
                    _layers(_layers.Count - BinaryResources.GetInt(0)).UnderWater = underWater
                    _layers(_layers.Count - BinaryResources.GetInt(0)).inputSandReese(MaxVtopShear, top, bottom, soil.FrictionAngle, startStress, soil.UnitWeightTotal * weightUnit, PrimaryResults.IsCyclicLoading, soil.kReese * modulusUnit)
                Case 2
                    _layers.Add(New siltReese)
                    _layers(_layers.Count - BinaryResources.GetInt(0)).UnderWater = underWater
                    _layers(_layers.Count - BinaryResources.GetInt(0)).inputSiltReese(MaxVtopShear, top, bottom, soil.FrictionAngle, soil.Cohesion * strengthUnit, startStress, soil.UnitWeightTotal * weightUnit, PrimaryResults.IsCyclicLoading, soil.kReese * modulusUnit)
                Case 5
                    _layers.Add(New weakRockReese)
                    _layers(_layers.Count - BinaryResources.GetInt(0)).UnderWater = underWater
                    ' Unlike the other cases, RockQu and ElasticModulus go in without a unit
                    ' factor, and the cyclic-loading flag is not passed.
                    _layers(_layers.Count - BinaryResources.GetInt(0)).inputweakRockReese(MaxVtopShear, top, bottom, soil.RockQu, startStress, soil.UnitWeightTotal * weightUnit, soil.ElasticModulus, BinaryResources.GetInt(1), BinaryResources.GetDouble(454))
                Case 4
                    _layers.Add(New StiffClayReeseW)
                    _layers(_layers.Count - BinaryResources.GetInt(0)).UnderWater = underWater
                    _layers(_layers.Count - BinaryResources.GetInt(0)).inputStiffClayW(MaxVtopShear, top, bottom, soil.UndrainedShearStrength * strengthUnit, startStress, soil.UnitWeightTotal * weightUnit, soil.e50, PrimaryResults.IsCyclicLoading)
                Case 3
                    _layers.Add(New StiffClayReeseNW)
                    _layers(_layers.Count - BinaryResources.GetInt(0)).UnderWater = underWater
                    ' Only this stiff-clay model receives the number of load cycles (NoCycles) as
                    ' well as the cyclic flag.
                    _layers(_layers.Count - BinaryResources.GetInt(0)).inputStiffClayNW(MaxVtopShear, top, bottom, soil.UndrainedShearStrength * strengthUnit, startStress, soil.UnitWeightTotal * weightUnit, BinaryResources.GetDouble(17), soil.e50, PrimaryResults.IsCyclicLoading, PrimaryResults.NoCycles)
            End Select
        End Sub
        ''' <summary>
        ''' Assigns each layer a GeostaticZ. Resistance starts as the Rult of one layer from
        ''' referenceDepth to that layer's EndDepth. For each layer, newtonRapshon then solves for
        ''' the depth z_G at which that layer alone would build up the resistance accumulated so
        ''' far, and GeostaticZ is z_G minus the layer's start below referenceDepth.
        ''' </summary>
        Public Sub ImplementGeorgiadisCorrection(ByVal referenceDepth As Double)
            Dim resistance As Double
            Dim myRatio As Double = BinaryResources.GetDouble(9)
            resistance = _layers(BinaryResources.GetInt(1)).Rult(referenceDepth, _layers(BinaryResources.GetInt(1)).EndDepth, myRatio, BinaryResources.GetDouble(8), BinaryResources.GetFloat(16))
            For i = BinaryResources.GetInt(0) To _layers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim z_G As Double = _layers(i).newtonRapshon(_layers(i).StartDepth - referenceDepth, resistance, myRatio)
                _layers(i).GeostaticZ = z_G - (_layers(i).StartDepth - referenceDepth) 'position on ground
                ' GeostaticZ is capped at a resource value when, added to the layer's depth below
                ' the ground surface, it would exceed that value.
                If _layers(i).GeostaticZ + (_layers(i).StartDepth - _layers(i).SurfaceDepth) > BinaryResources.GetDouble(8) Then _layers(i).GeostaticZ = BinaryResources.GetDouble(8)
                ' An infinite or NaN result from newtonRapshon is replaced by the same resource
                ' value, so later layers do not inherit a non-finite position.
                If Double.IsInfinity(_layers(i).GeostaticZ) Then _layers(i).GeostaticZ = BinaryResources.GetDouble(8) 'avoid problems due to singularity caused by background error
                If Double.IsNaN(_layers(i).GeostaticZ) Then _layers(i).GeostaticZ = BinaryResources.GetDouble(8)
                ' The layer's own full-depth Rult is added after its GeostaticZ is found, so the
                ' next layer is matched against the resistance of everything above it.
                resistance += _layers(i).Rult(_layers(i).StartDepth, _layers(i).EndDepth, myRatio, BinaryResources.GetDouble(8), BinaryResources.GetFloat(16))
            Next


        End Sub


        ''' <summary>
        ''' Rebuilds the section and fin state for one pile. The fin lists and flags are reset first
        ''' so fins from a previous pile do not remain. GeneralType picks the branch: 1 helical, 0
        ''' non-helical, 2 stone column. Any other value adds no sections.
        ''' </summary>
        Public Sub addPileProperties(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile, ByVal analysis As MOD_HelicalPileResults.HelicalPileResults)


            IsActive = pile.IsHelical
            theta = pile.Angle - BinaryResources.GetDouble(198)
            _rotationAngle = pile.AnglePlan
            _finConfigs = New List(Of PileFinModule.PileFinConfiguration)
            _finLengths = New List(Of Double)
            _finsApplied = BinaryResources.GetInt(1)
            _finAngle = BinaryResources.GetDouble(8)
            Dim pileLength As Double = pile.GetLength
            Dim generalType As Integer = pile.GeneralType
            Select Case generalType
                Case 1 'Helical pile
                    helicalProperties(anchor, pile)
                    If anchor.HasFins Then
                        ' The fin's ConfigTag is looked up in the project's fin configurations.
                        ' Only an index at or above the resource threshold leads to the fin being
                        ' used.
                        Dim index As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, anchor.MyFin.ConfigTag)
                        If index >= BinaryResources.GetInt(1) Then
                            _finAngle = anchor.MyFin.THETA_DEG
                            ' GetLstart gives the fin's start length along a pile of this length.
                            ' A fin whose start falls below the resource limit is not added, but
                            ' _finsApplied is still set below.
                            Dim myDaD As Double = anchor.MyFin.GetLstart(pileLength, BinaryResources.GetDouble(8))
                            If myDaD >= BinaryResources.GetDouble(8) Then
                                Me._finConfigs.Add(CountryLookup.Project3D.PileFinConfigs(index).Clone(BinaryResources.GetInt(1)))
                                Me._finLengths.Add(myDaD)
                            End If
                            _finsApplied = BinaryResources.GetInt(0)
                        End If
                    End If
                Case 0
                    NonHelicalProperties(pile)
                    ' Non-helical piles can carry several fins. Each is checked and added the same
                    ' way as the single helical fin, but _finAngle is left at its reset value.
                    For Each fin In pile.MyFins
                        Dim index As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, fin.ConfigTag)
                        If index >= BinaryResources.GetInt(1) Then
                            Dim myDaD As Double = fin.GetLstart(pileLength, BinaryResources.GetDouble(8))
                            If myDaD >= BinaryResources.GetDouble(8) Then
                                Me._finConfigs.Add(CountryLookup.Project3D.PileFinConfigs(index).Clone(BinaryResources.GetInt(1)))
                                Me._finLengths.Add(myDaD)
                            End If
                            _finsApplied = BinaryResources.GetInt(0)
                        End If
                    Next

                Case 2
                    ' For stone columns the nonlinear path also needs the earlier analysis
                    ' results, for their p-y responses.
                    If PrimaryResults.NonLinearPile Then
                        StoneColumnPropertiesNonLinear(pile, analysis)
                    Else
                        StoneColumnProperties(pile)
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' Chooses nonlinear fiber-type sections or elastic sections from the
        ''' PrimaryResults.NonLinearPile flag, so inputGeneral has to run before this.
        ''' </summary>
        Public Sub helicalProperties(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile)
            If PrimaryResults.NonLinearPile Then
                nonlinearpiles(anchor, pile)
            Else
                linearPiles(anchor, pile)
            End If

        End Sub

        ''' <summary>
        ''' The sections of a pile that is not helical: nonlinear ones from nonlinearpilesNH, else one
        ''' elastic section per layer section, in the units StoneColumnProperties uses.
        ''' </summary>
        Public Sub NonHelicalProperties(ByRef pile As MOD_Helical.Helical_Pile)
            _topDepth = pile.Z
            _layerSections = pile.Li
            If PrimaryResults.NonLinearPile Then
                nonlinearpilesNH(pile)
            Else
                ' One addLsec call per layer section, with the loop counter passed straight
                ' through. addLsec shifts it by a resource offset to index _layerSections.
                For i = BinaryResources.GetInt(0) To _layerSections.Count Step BinaryResources.GetInt(0)
                    addLsec(i)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Adds the elastic section of layer section i (counted from 1) of the pile in hand.
        ''' </summary>
        Public Sub addLsec(ByVal i As Integer)
            ' Len3unit multiplies areas and Len2unit multiplies inertias, as linearPiles applies
            ' them. Both are powers of the length factor x.
            Dim Len2unit As Double = Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(15))
            Dim Len3unit As Double = Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11))
            Dim Lenunit As Double = CountryLookup.GeneralInfo.x
            Dim Eunit As Double
            ' For three particular unit-system codes, the modulus factor is a resource constant
            ' divided by a power of x. Every other system uses GeneralInfo.s directly.
            If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Or
                CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(16) Or
                CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(2) Then Eunit = BinaryResources.GetDouble(9) / Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11)) Else Eunit = CountryLookup.GeneralInfo.s
            ' The section comes from the NonHelicalSections entry selected by this layer section's
            ' NonHelicalIndex.
            _sections.Add(CountryLookup.NonHelicalSections(_layerSections(i - BinaryResources.GetInt(0)).NonHelicalIndex).getElasticSection(i - BinaryResources.GetInt(0), Len3unit, Lenunit, Eunit, Len2unit))
        End Sub

        ''' <summary>
        ''' Builds one elastic stone-column section per layer section. The diameter comes from the
        ''' project's StoneColumnSections entry scaled by GeneralInfo.z.
        ''' </summary>
        Public Sub StoneColumnProperties(ByRef pile As MOD_Helical.Helical_Pile)
            _topDepth = pile.Z

            _layerSections = pile.Li
            For i = BinaryResources.GetInt(0) To _layerSections.Count Step BinaryResources.GetInt(0)
                Dim Len2unit As Double = Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(15))
                Dim Len3unit As Double = Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11))
                Dim Lenunit As Double = CountryLookup.GeneralInfo.x
                Dim Eunit As Double
                If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Or
                    CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(16) Or
                    CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(2) Then Eunit = BinaryResources.GetDouble(9) / Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11)) Else Eunit = CountryLookup.GeneralInfo.s
                Eunit = BinaryResources.GetDouble(9)
                ' The object name is the loop counter followed by a decoded text suffix.
                Dim a1 As New GeotextileStoneCol(i & TextDecoder.Decode("", 58805))
                'stone column section
                a1.SectionId = _layerSections(i - BinaryResources.GetInt(0)).NonHelicalIndex
                a1.Diameter = CountryLookup.Project3D.StoneColumnSections(a1.SectionId).Diameter * CountryLookup.Project3D.GeneralInfo.z
                _sections.Add(a1.getElasticSection(i - BinaryResources.GetInt(0), Len3unit, Lenunit, Eunit, Len2unit, BinaryResources.GetInt(1) <> Nothing, BinaryResources.GetInt(1), BinaryResources.GetInt(0)))

            Next


        End Sub

        ''' <summary>
        ''' Nonlinear stone-column sections. Each layer section pairs the stored p-y response of one
        ''' stress point for index i with a fixed two-point P-y addition built from resource
        ''' constants. Both are passed to StoneCirSectionNH with the scaled column diameter.
        ''' </summary>
        Public Sub StoneColumnPropertiesNonLinear(ByRef pileGeoPar As MOD_Helical.Helical_Pile, ByRef analysis As MOD_HelicalPileResults.HelicalPileResults)
            _topDepth = pileGeoPar.Z

            _layerSections = pileGeoPar.Li
            For i = BinaryResources.GetInt(0) To _layerSections.Count Step BinaryResources.GetInt(0)
                Dim a1 As New GeotextileStoneCol(i & TextDecoder.Decode("", 60238))
                a1.SectionId = _layerSections(i - BinaryResources.GetInt(0)).NonHelicalIndex
                a1.Diameter = CountryLookup.Project3D.StoneColumnSections(a1.SectionId).Diameter * CountryLookup.Project3D.GeneralInfo.z
                ' The analysis passed in must already hold p-y results for a stress point, with
                ' one PYpileSTR entry per layer section index.
                Dim X As MOD_HelicalPileResults.PYresponse = analysis.StressPoints(BinaryResources.GetInt(1)).PYpileSTR(i)
                Dim myAddition As New MOD_HelicalPileResults.PYresponse
                With myAddition
                    .P = {BinaryResources.GetDouble(85), BinaryResources.GetDouble(127)}
                    .y = {BinaryResources.GetDouble(9), BinaryResources.GetDouble(88)}
                End With
                StoneCirSectionNH(pileGeoPar, pileGeoPar.Li(i - BinaryResources.GetInt(0)).NonHelicalIndex,
                                  CountryLookup.Project3D.StoneColumnSections(a1.SectionId).Diameter * CountryLookup.Project3D.GeneralInfo.z,
                                  myAddition, X)

            Next


        End Sub
        ''' <summary>
        ''' Clears only the sections; soil layers and fin lists stay until clearSoilLayers or the
        ''' next addPileProperties call.
        ''' </summary>
        Public Sub clearPileProperties()
            _sections.Clear()
        End Sub

        ''' <summary>
        ''' Appends elastic sections in a fixed order, each with its own MaterialTag: bare shaft,
        ''' grouted shaft, external pipe or external RC, RC only, then a combined section. Added
        ''' materials are turned into a transformed section with the steel modulus anchor.E, so
        ''' concrete or grout area and inertia are scaled by their modular ratio.
        ''' </summary>
        Public Sub linearPiles(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile)
            Dim UnitE As Double
            If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) _
                                                          Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(16) _
                                                          Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(2) Then
                UnitE = BinaryResources.GetDouble(9) / Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11))
            Else
                UnitE = CountryLookup.GeneralInfo.s
            End If

            Dim Len2unit As Double = Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(15))
            Dim Len3unit As Double = Math.Pow(CountryLookup.GeneralInfo.x, BinaryResources.GetDouble(11))
            Dim Lenunit As Double = CountryLookup.GeneralInfo.x



            ' The bare shaft section uses the same inertia about both axes and the shaft diameter
            ' Dp for both dimensions.
            _sections.Add(New ElasticSection With {.MaterialTag = BinaryResources.GetInt(1)})
            ' Weight term: steel area times steel g, divided by the product of the first design
            ' section's Water.Height and ProjectInfo.Gap. The later sections compute it the same
            ' way, adding any grout or concrete part.
            Dim myUnitGbarTop2 As Double =
                    anchor.A * Len3unit * CountryLookup.Steel(BinaryResources.GetInt(1)).g / (CountryLookup.DesignSections(BinaryResources.GetInt(1)).Water.Height * CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.Gap)
            _sections(_sections.Count - BinaryResources.GetInt(0)).inputElastic(_sections.Count, anchor.A * Len3unit, anchor.E * UnitE, anchor.I * Len2unit, anchor.I * Len2unit,
                                            myUnitGbarTop2, anchor.Dp * Lenunit, anchor.Dp * Lenunit)
            If pile.ShaftIsGrouted Then
                _freeLength = pile.Lfree
                ' Example: Lfree 2, Lfix 6 and ShaftGrout_Offset 0.5 give a grouted length of 7.5.
                _groutedLength = pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset
                SubStepCount = BinaryResources.GetInt(0)
                ' Grout area and inertia are powers of ShaftGroutDiameter times the ratio Ec/E.
                ' For Ec 25 000 and E 200 000 the ratio is 0.125, so the grout counts at one
                ' eighth of its size in steel terms.
                Dim groutA As Double = anchor.Ec / anchor.E * BinaryResources.GetDouble(10) * Math.Pow(pile.ShaftGroutDiameter, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15)
                Dim groutI As Double = anchor.Ec / anchor.E * BinaryResources.GetDouble(10) * Math.Pow(pile.ShaftGroutDiameter, BinaryResources.GetDouble(15)) / BinaryResources.GetDouble(244)
                _sections.Add(New ElasticSection With {.MaterialTag = BinaryResources.GetInt(3)})
                Dim myUnitGbarTop3 As Double = (anchor.A * Len3unit * CountryLookup.Steel(BinaryResources.GetInt(1)).g +
                                           groutA * Len3unit * CountryLookup.Concrete(BinaryResources.GetInt(1)).g) /
                                               (CountryLookup.DesignSections(BinaryResources.GetInt(1)).Water.Height * CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.Gap)
                ' The combined section's outer size is the larger of the shaft and grout
                ' diameters.
                _sections(_sections.Count - BinaryResources.GetInt(0)).inputElastic(_sections.Count, (groutA + anchor.A) * Len3unit, anchor.E * UnitE,
                                                     (anchor.I + groutI) * Len2unit, (groutI + anchor.I) * Len2unit,
                                                     myUnitGbarTop3, Math.Max(anchor.Dp, pile.ShaftGroutDiameter) * Lenunit,
                                                     Math.Max(anchor.Dp, pile.ShaftGroutDiameter) * Lenunit)

            End If


            If anchor.HasExternalPipe Then
                MaxMtop = BinaryResources.GetFloat(20) 'NE THING NEW EYPARXH AKRIBH ME HELICAL ISWS NA RESEI ME AYTO
                _externalLength = pile.Lexternal
                StepCount = BinaryResources.GetInt(0)
                _sections.Add(New ElasticSection With {.MaterialTag = BinaryResources.GetInt(2)})
                ' Shaft and external pipe are both steel, so their areas and inertias add without
                ' any ratio.
                Dim myUnitGbarTop3 As Double = (anchor.A + anchor.ExternalPipe.A) * Len3unit * CountryLookup.Steel(BinaryResources.GetInt(1)).g /
                                               (CountryLookup.DesignSections(BinaryResources.GetInt(1)).Water.Height * CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.Gap)
                _sections(_sections.Count - BinaryResources.GetInt(0)).inputElastic(_sections.Count, (anchor.A + anchor.ExternalPipe.A) * Len3unit, anchor.E * UnitE, (anchor.I + anchor.ExternalPipe.I) * Len2unit, (anchor.I + anchor.ExternalPipe.I) * Len2unit,
                                                    myUnitGbarTop3, anchor.ExternalPipe.Dp * Lenunit, anchor.ExternalPipe.Dp * Lenunit)
            ElseIf anchor.HasExternalRC Then
                MaxMtop = BinaryResources.GetFloat(20) 'NE THING NEW EYPARXH AKRIBH ME HELICAL ISWS NA RESEI ME AYTO
                _externalLength = pile.Lexternal
                Dim x As SectionModule.ConcreteSection = anchor.RC
                ' Concrete area and inertia of the RC casing are scaled by concrete E over
                ' anchor.E before being added to the steel.
                Dim mn3 As Double = CountryLookup.Concrete(x.ConcMatIndex).E / anchor.E * x.Area
                Dim mn4 As Double = CountryLookup.Concrete(x.ConcMatIndex).E / anchor.E * x.Return_Ixx(BinaryResources.GetInt(1) <> Nothing, CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo)
                _sections.Add(New ElasticSection With {.MaterialTag = BinaryResources.GetInt(16)})
                Dim myUnitGbarTop3 As Double = ((anchor.A + x.Area) * Len3unit * CountryLookup.Steel(BinaryResources.GetInt(1)).g +
                                                (mn3 * Len3unit * CountryLookup.Concrete(x.ConcMatIndex).g)) / (CountryLookup.DesignSections(BinaryResources.GetInt(1)).Water.Height * CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.Gap)
                _sections(_sections.Count - BinaryResources.GetInt(0)).inputElastic(_sections.Count, (mn3 + anchor.A + x.Area) * Len3unit, anchor.E * UnitE,
                                                    (mn4 + anchor.I + anchor.ExternalPipe.I) * Len2unit, mn4 + anchor.I + x.Return_Ixx(BinaryResources.GetInt(1) <> Nothing, CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo) * Len2unit,
                                                    myUnitGbarTop3, x.Height * Lenunit, x.Height * Lenunit)
                ' A positive LrcONLY adds a further section of concrete alone. That section uses
                ' the concrete modulus itself rather than a transformed steel section.
                If pile.LrcONLY > BinaryResources.GetDouble(8) Then
                    LrcONLY = pile.LrcONLY
                    _sections.Add(New ElasticSection With {.MaterialTag = BinaryResources.GetInt(17)})
                    Dim myUnitGbarTop4 As Double = (x.Area * Len3unit * CountryLookup.Concrete(x.ConcMatIndex).g) /
                                                   (CountryLookup.DesignSections(BinaryResources.GetInt(1)).Water.Height * CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.Gap)
                    Dim I44 As Double = x.Return_Ixx(BinaryResources.GetInt(1) <> Nothing, CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo) * Len2unit
                    _sections(_sections.Count - BinaryResources.GetInt(0)).inputElastic(_sections.Count, x.Area * Len3unit, CountryLookup.Concrete(x.ConcMatIndex).E * UnitE,
                                                        I44, I44,
                                                        myUnitGbarTop4, x.Height * Lenunit, x.Height * Lenunit)
                End If
            End If

            ' When an external pipe or RC casing and shaft grout both exist, one more section
            ' combines all the parts, with the outer size taken as the larger of grout and casing
            ' where both are given.
            If anchor.HasExternalPipe And pile.ShaftIsGrouted Then
                Dim groutA As Double = anchor.Ec / anchor.E * BinaryResources.GetDouble(10) * Math.Pow(pile.ShaftGroutDiameter, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15)
                Dim groutI As Double = anchor.Ec / anchor.E * BinaryResources.GetDouble(10) * Math.Pow(pile.ShaftGroutDiameter, BinaryResources.GetDouble(15)) / BinaryResources.GetDouble(244)
                _sections.Add(New ElasticSection With {.MaterialTag = BinaryResources.GetInt(15)})
                Dim myUnitGbarTop4 As Double = ((anchor.A + anchor.ExternalPipe.A) * Len3unit * CountryLookup.Steel(BinaryResources.GetInt(1)).g + groutA * Len3unit * CountryLookup.Concrete(BinaryResources.GetInt(1)).g) /
                                               (CountryLookup.DesignSections(BinaryResources.GetInt(1)).Water.Height * CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.Gap)
                _sections(_sections.Count - BinaryResources.GetInt(0)).inputElastic(_sections.Count, (groutA + anchor.A + anchor.ExternalPipe.A) * Len3unit, anchor.E * UnitE,
                                                    (groutI + anchor.I + anchor.ExternalPipe.I) * Len2unit, (groutI + anchor.I + anchor.ExternalPipe.I) * Len2unit,
                                                    myUnitGbarTop4, (Math.Max(pile.ShaftGroutDiameter, anchor.ExternalPipe.Dp)) * Lenunit,
                                                    Math.Max(pile.ShaftGroutDiameter, anchor.ExternalPipe.Dp) * Lenunit)
            ElseIf anchor.HasExternalRC And pile.ShaftIsGrouted Then
                Dim filed As SectionModule.ConcreteSection = anchor.RC
                Dim mn4 As Double = CountryLookup.Concrete(filed.ConcMatIndex).E / anchor.E * BinaryResources.GetDouble(10) * filed.Area
                Dim mn3 As Double = CountryLookup.Concrete(filed.ConcMatIndex).E / anchor.E * BinaryResources.GetDouble(10) * filed.Return_Ixx(BinaryResources.GetInt(1) <> Nothing, CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo)
                _sections.Add(New ElasticSection)
                Dim myUnitGbarTop3 As Double = ((anchor.A + filed.Area) * Len3unit * CountryLookup.Steel(BinaryResources.GetInt(1)).g +
                                                 (mn4 * Len3unit * CountryLookup.Concrete(filed.ConcMatIndex).g)) /
                                               (CountryLookup.DesignSections(BinaryResources.GetInt(1)).Water.Height * CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.Gap)
                _sections(_sections.Count - BinaryResources.GetInt(0)).inputElastic(_sections.Count, (mn4 + anchor.A + filed.Area) * Len3unit, anchor.E * UnitE,
                                                       (mn3 + anchor.I + anchor.ExternalPipe.I) * Len2unit, mn3 + anchor.I + filed.Return_Ixx(BinaryResources.GetInt(1) <> Nothing, CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo) * Len2unit,
                                                       myUnitGbarTop3, filed.Height * Lenunit, filed.Height * Lenunit)

            End If


        End Sub


        ''' <summary>
        ''' Picks the nonlinear section builder from anchor.SectionType through the zerZeroPile
        ''' codes. A value outside those codes adds no section.
        ''' </summary>
        Public Sub nonlinearpiles(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef pile As MOD_Helical.Helical_Pile)
            Select Case anchor.SectionType
                Case zerZeroPile.Circular
                    'cpulsone steel sections (circular hollow steel pipes)
                    steelPipeInput(anchor, pile)
                Case zerZeroPile.Square_Hollow
                    'this part is for the square hollow sections for concrete and steel
                    squareHollowInput(anchor, pile)
                Case zerZeroPile.Square_Solid
                    squareSolidInput(anchor, pile)
            End Select

        End Sub

        ''' <summary>
        ''' For each layer section, a section-type property named by a decoded string is read
        ''' late-bound through CallByName and matched against resource codes to pick a steel or
        ''' concrete (circular, hollow circular, rectangular, octagonal) nonlinear builder. Any
        ''' unmatched type falls back to the elastic addLsec section.
        ''' </summary>
        Public Sub nonlinearpilesNH(ByRef pile As MOD_Helical.Helical_Pile)

            For i = BinaryResources.GetInt(0) To pile.Li.Count Step BinaryResources.GetInt(0)
                Dim myType = CallByName(CountryLookup.NonHelicalSections(pile.Li.Item(i - BinaryResources.GetInt(0)).NonHelicalIndex), TextDecoder.Decode("", 60023), CallType.Get)
                If myType = BinaryResources.GetInt(2) Then
                    steelSectionNh(pile, pile.Li.Item(i - BinaryResources.GetInt(0)).NonHelicalIndex)
                ElseIf myType = BinaryResources.GetInt(1) Then

                    ConcreteCirSectionNH(pile, pile.Li.Item(i - BinaryResources.GetInt(0)).NonHelicalIndex)
                ElseIf myType = BinaryResources.GetInt(19) Then
                    ConcreteCirHollowSectionNH(pile, pile.Li.Item(i - BinaryResources.GetInt(0)).NonHelicalIndex)
                ElseIf myType = BinaryResources.GetInt(0) Then
                    ConcreteRectSectionNH(pile, pile.Li.Item(i - BinaryResources.GetInt(0)).NonHelicalIndex)
                ElseIf myType = BinaryResources.GetInt(3) Then
                    ConcreteOctaSectionNH(pile, pile.Li.Item(i - BinaryResources.GetInt(0)).NonHelicalIndex)
                Else
                    addLsec(i)
                End If
            Next


        End Sub

    End Class
End Module
