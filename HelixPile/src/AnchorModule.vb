' Models soil reinforcement elements and manages the list of them held by a design section. A
' SoilReinforcement is built from geometry arguments plus defaults read from BinaryResources, and
' its arrays are sized per stage. Later calls set up its elements, compute structural results over
' all stages and, for active stages, skin frictions. The module routines add, delete, write and
' reload the section's ControlPoints list. SoilReinfToString writes an opening token, a count and
' each item's record, and SoilReinfFromString reads a token, a count and that many records back.
' CreateStructuralSections seeds the project model's steel strip, geogrid or geotextile catalogue
' with one default entry and converts its units when the project uses another system.
Partial Module AnchorModule
    Partial Public Class SoilReinforcement
        ''' <summary>
        ''' The parameterless constructor leaves every array field Nothing, and only field
        ''' initializers such as FacingStrength run, so the stage arrays must be sized before
        ''' SetDefaultRFs or ToString is called.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' Builds a reinforcement from its two end points and the stage layout, and none of the
        ''' ByRef arguments is assigned. Every scalar field is filled from BinaryResources defaults
        ''' except the coordinates, the type and the values that depend on the unit system.
        ''' </summary>
        Public Sub New(ByRef stageCount As Integer, ByRef activeStage As Integer, ByRef startX As Double, ByRef startZ As Double, ByRef endX As Double,
                    ByRef endZ As Double, ByRef subType As Integer, ByRef reinfType As Integer, ByRef unitSystem As Integer)
            ' The start point becomes the head. FirstPointX and FirstPointZ are not set here and
            ' stay 0.
            Me.HeadX = startX
            Me.HeadZ = startZ
            Me.EndPointX = endX
            Me.EndPointZ = endZ
            Me.Index = BinaryResources.GetInt(1)
            Me.IsContinuous = BinaryResources.GetInt(1) <> 0
            Me.IsPermanent = BinaryResources.GetInt(1) <> 0
            Me.IncludeCohesion = BinaryResources.GetInt(1) <> 0
            Me.AdhesionF = BinaryResources.GetDouble(8)
            ' Type is set to a table default here and is replaced by reinfType only after
            ' CalcLtotal and SetAngle have run.
            Me.Type = BinaryResources.GetInt(1)
            Me.GeoFactor = BinaryResources.GetDouble(8)
            ' Lfix comes from CalcLtotal, which runs after the end points are stored. It is then
            ' rounded to a table-given number of decimal places with Math.Round, which rounds
            ' midpoints to even by default.
            Me.Lfix = CalcLtotal()
            Me.Lfix = Math.Round(Lfix, BinaryResources.GetInt(2))
            Me.Lfree = BinaryResources.GetDouble(8)
            SetAngle()
            Me.Type = reinfType
            ' Area and Coefficient are chosen by reinforcement type, and a Type outside the three
            ' cases leaves both at 0.
            Select Case Me.Type
                Case 0
                    Me.Area = BinaryResources.GetDouble(9)
                    Me.Coefficient = BinaryResources.GetDouble(11)
                Case 1
                    Me.Area = BinaryResources.GetDouble(155)
                    Me.Coefficient = BinaryResources.GetDouble(11)
                Case 2
                    Me.Area = BinaryResources.GetDouble(8)
                    Me.Coefficient = BinaryResources.GetDouble(11)
            End Select
            ' The stage arrays are declared without bounds, so they are sized from stageCount here
            ' before the loop below writes into them.
            RedimInputParameters(stageCount)
            ' Gives each stage the same default capacity loss and three reinforcement force values
            ' that SetDefaultRFs applies.
            For j As Integer = BinaryResources.GetInt(1) To stageCount Step BinaryResources.GetInt(0)
                Me.CapLoss(j) = BinaryResources.GetDouble(9)
                Me.ReinforcementForceI(j) = BinaryResources.GetDouble(52)
                Me.ReinforcementForceD(j) = BinaryResources.GetDouble(15)
                Me.ReinforcementForceC(j) = BinaryResources.GetDouble(11)
            Next
            Me.nDIV = BinaryResources.GetDouble(85)
            ' Marks the stages in which the reinforcement is active, starting from activeStage,
            ' using two flags taken from the table.
            SetActiveFrom(activeStage, stageCount, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
            ' In a single-line If, both assignments after Then belong to the matching unit system
            ' and both after Else belong to every other system, so Spacing and DesignLoad always
            ' change together.
            If unitSystem = BinaryResources.GetInt(0) Then Me.Spacing = BinaryResources.GetDouble(94) : Me.DesignLoad = BinaryResources.GetDouble(17) Else Me.Spacing = BinaryResources.GetDouble(239) : Me.DesignLoad = BinaryResources.GetDouble(1)
        End Sub
        Public Name As String
        Public Type As Integer 'Σιδερένια Λωρίδα Steel Strip    Σιδερένιο γεωπλέγμα Geogrid    Γεωύφασμα Geotextile
        Public Lfree As Double
        Public Lfix As Double
        Public Angle As Double
        Public Spacing As Double
        Public Area As Double
        Public Index As Integer
        Public IsPermanent As Boolean
        Public IncludeCohesion As Boolean
        Public AdhesionF As Double
        Public Coefficient As Double
        ''' <summary>
        ''' This is a field initializer, so it runs for both constructors before their bodies.
        ''' </summary>
        Public FacingStrength As Double = BinaryResources.GetDouble(8)
        ''' <summary>
        ''' These arrays are indexed by stage. SetDefaultRFs and ToString take IsActive's upper
        ''' bound as the stage count, so UseCapacityLoss, CapLoss, UseCustomCap and CustomCap need
        ''' at least the same bound.
        ''' </summary>
        Public IsActive() As Boolean
        Public IsContinuous As Boolean
        Public UseCapacityLoss() As Boolean
        Public CapLoss() As Double
        Public UseCustomCap() As Boolean
        Public CustomCap() As Double
        Public UsePercentageLoss As Boolean
        Public GeoFactor As Double
        Public HeadX As Double
        Public HeadZ As Double
        Public FirstPointX As Double
        Public FirstPointZ As Double
        Public EndPointX As Double
        Public EndPointZ As Double
        Public nDIV As Double
        Public DesignLoad As Double

        Public AxialForce() As Double
        Public HorizontalForces() As Double
        Public BondStress() As Double
        Public Capacities() As Double
        Public Moduli(,) As Double
        Public FrictionRatios(,) As Double
        Public CohesionNodes(,) As Double
        Public AccumulatedForce(,) As Double
        Public SkinUndrainedStrength(,) As Double
        Public DampingMatrix(,) As Double
        Public ConstraintMatrix(,) As Double
        Public Forces() As Double
        Public NodeZ() As Double
        Public SkinSupportValues(,) As Double

        Public BendingMoments() As Double
        Public DeformedZs() As Double
        Public AxialForces() As Double
        Public DisplacedXs() As Double
        Public DisplacedZs() As Double
        Public Deflections() As Double
        Public Codes() As Integer
        Public StressCheck() As Double
        Public BendingStress() As Double
        Public AxialStress() As Double
        Public StressCheckMax As Double
        Public PeakAxialStress As Double
        Public PeakShearStress As Double
        Public Pall() As Double
        Public Pult() As Double

        Public PallSTR() As Double
        Public PallGEO() As Double
        Public PultSTR() As Double
        Public ReinforcementForceI() As Double
        Public ReinforcementForceC() As Double
        Public ReinforcementForceD() As Double
        Public PultGEO() As Double

        Public Rmax As Double
        Public Rmin As Double

        Public AltRmax As Double
        Public GlobalRmin As Double
        Public Factor As Double
        Public GlobalAxialStress As Double
        Public GlobalShearStress As Double

        Public StageIndexStart As Integer
        Public AxialStressIndex As Integer
        Public ElementCount As Integer

        Public Anchorages() As Double
        Public FactorOfSafetyGeo() As Double

        Public Info As PathDetection.PathShape

        ''' <summary>
        ''' Resets the per-stage defaults, spacing and design load to the values the constructor
        ''' uses. The loop runs up to IsActive's upper bound, so IsActive must be allocated first.
        ''' </summary>
        Public Sub SetDefaultRFs(ByRef unitSystem As Integer)
            For j As Integer = BinaryResources.GetInt(1) To IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                Me.CapLoss(j) = BinaryResources.GetDouble(9)
                Me.ReinforcementForceI(j) = BinaryResources.GetDouble(52)
                Me.ReinforcementForceD(j) = BinaryResources.GetDouble(15)
                Me.ReinforcementForceC(j) = BinaryResources.GetDouble(11)
            Next
            If unitSystem = BinaryResources.GetInt(0) Then Me.Spacing = BinaryResources.GetDouble(94) : Me.DesignLoad = BinaryResources.GetDouble(17) Else Me.Spacing = BinaryResources.GetDouble(239) : Me.DesignLoad = BinaryResources.GetDouble(1)
        End Sub

        ''' <summary>
        ''' Writes the reinforcement as text in this order: a block of its properties, a block of
        ''' its point coordinates with division and load values, the stage count, and then one
        ''' record per stage. The separator goes between values, and each block ends with a decoded
        ''' terminator.
        ''' </summary>
        Public Overloads Function ToString(ByRef separator As String, ByRef version As Double) As String
            ' An empty Name is replaced with a decoded default name before writing, so this call
            ' changes the object itself.
            If Name = "" Then
                Name = TextDecoder.Decode("", 61623)
            End If
            Dim result As String = Name & TextDecoder.Decode("", 57704)

            ' Each block is built in a fixed-size array. One slot holds the text built so far and
            ' the other slots hold values and separators. String.Concat joins the slots in index
            ' order, so the written order follows the table indices rather than the order of these
            ' statements, and slots left unassigned add nothing.
            Dim headParts(BinaryResources.GetInt(75) - 1) As String
            headParts(BinaryResources.GetInt(1)) = result
            headParts(BinaryResources.GetInt(0)) = CStr(Type)
            headParts(BinaryResources.GetInt(3)) = separator
            headParts(BinaryResources.GetInt(2)) = CStr(Lfree)
            headParts(BinaryResources.GetInt(15)) = separator
            headParts(BinaryResources.GetInt(16)) = CStr(Lfix)
            headParts(BinaryResources.GetInt(17)) = separator
            headParts(BinaryResources.GetInt(18)) = CStr(Angle)
            headParts(BinaryResources.GetInt(19)) = separator
            headParts(BinaryResources.GetInt(20)) = CStr(Spacing)
            headParts(BinaryResources.GetInt(21)) = separator
            ' CStr writes Booleans in their text form and formats Doubles with the current
            ' culture, so the decimal separator in the output depends on that culture.
            headParts(BinaryResources.GetInt(22)) = CStr(IsContinuous)
            headParts(BinaryResources.GetInt(23)) = separator
            headParts(BinaryResources.GetInt(24)) = CStr(IsPermanent)
            headParts(BinaryResources.GetInt(25)) = separator
            headParts(BinaryResources.GetInt(26)) = CStr(Index)
            headParts(BinaryResources.GetInt(27)) = separator
            headParts(BinaryResources.GetInt(28)) = CStr(Area)
            headParts(BinaryResources.GetInt(14)) = separator
            headParts(BinaryResources.GetInt(66)) = CStr(Coefficient)
            headParts(BinaryResources.GetInt(42)) = separator
            headParts(BinaryResources.GetInt(67)) = CStr(UsePercentageLoss)
            headParts(BinaryResources.GetInt(68)) = separator
            headParts(BinaryResources.GetInt(69)) = CStr(IncludeCohesion)
            headParts(BinaryResources.GetInt(70)) = separator
            headParts(BinaryResources.GetInt(71)) = CStr(AdhesionF)
            headParts(BinaryResources.GetInt(72)) = separator
            headParts(BinaryResources.GetInt(73)) = CStr(GeoFactor)
            headParts(BinaryResources.GetInt(74)) = separator
            result = String.Concat(headParts)

            ' The second block holds the head, first point and end point coordinates followed by
            ' nDIV and DesignLoad, and it is closed by the same terminator as the first block.
            Dim pointParts(BinaryResources.GetInt(28) - 1) As String
            pointParts(BinaryResources.GetInt(1)) = result
            pointParts(BinaryResources.GetInt(0)) = CStr(HeadX)
            pointParts(BinaryResources.GetInt(3)) = separator
            pointParts(BinaryResources.GetInt(2)) = CStr(HeadZ)
            pointParts(BinaryResources.GetInt(15)) = separator
            pointParts(BinaryResources.GetInt(16)) = CStr(FirstPointX)
            pointParts(BinaryResources.GetInt(17)) = separator
            pointParts(BinaryResources.GetInt(18)) = CStr(FirstPointZ)
            pointParts(BinaryResources.GetInt(19)) = separator
            pointParts(BinaryResources.GetInt(20)) = CStr(EndPointX)
            pointParts(BinaryResources.GetInt(21)) = separator
            pointParts(BinaryResources.GetInt(22)) = CStr(EndPointZ)
            pointParts(BinaryResources.GetInt(23)) = separator
            pointParts(BinaryResources.GetInt(24)) = CStr(nDIV)
            pointParts(BinaryResources.GetInt(25)) = separator
            pointParts(BinaryResources.GetInt(26)) = CStr(DesignLoad)
            pointParts(BinaryResources.GetInt(27)) = TextDecoder.Decode("", 57704)
            result = String.Concat(pointParts)

            ' The stage count written is IsActive's upper bound, and the loop writes one record
            ' for each index up to it.
            Dim stageCount As Integer = IsActive.GetUpperBound(BinaryResources.GetInt(1))
            result = result & CStr(stageCount) & TextDecoder.Decode("", 57704)
            For j As Integer = BinaryResources.GetInt(1) To stageCount Step BinaryResources.GetInt(0)
                ' Each stage record holds that stage's active flag, its capacity-loss flag and
                ' value, and its custom-capacity flag and value.
                Dim stageParts(BinaryResources.GetInt(22) - 1) As String
                stageParts(BinaryResources.GetInt(1)) = result
                stageParts(BinaryResources.GetInt(0)) = CStr(IsActive(j))
                stageParts(BinaryResources.GetInt(3)) = separator
                stageParts(BinaryResources.GetInt(2)) = CStr(UseCapacityLoss(j))
                stageParts(BinaryResources.GetInt(15)) = separator
                stageParts(BinaryResources.GetInt(16)) = CStr(CapLoss(j))
                stageParts(BinaryResources.GetInt(17)) = separator
                stageParts(BinaryResources.GetInt(18)) = CStr(UseCustomCap(j))
                stageParts(BinaryResources.GetInt(19)) = separator
                stageParts(BinaryResources.GetInt(20)) = CStr(CustomCap(j))
                stageParts(BinaryResources.GetInt(21)) = TextDecoder.Decode("", 57704)
                result = String.Concat(stageParts)
            Next
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Appends a new reinforcement to the section's ControlPoints. It is sized to the section's
    ''' stage count, active from stage s, has end points (x, y) and (x2, y2), and takes table
    ''' defaults for both type arguments plus the project's unit system. su refers to the same list
    ''' object, so adding to it changes the section.
    ''' </summary>
    Public Sub AddSoilReinforcement(ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef s As Integer, ByRef x As Double, ByRef y As Double, ByRef x2 As Double, ByRef y2 As Double)
        Dim su As List(Of SoilReinforcement) = GeneralInfo.ControlPoints
        Dim j As Integer = 0
        Dim k As Integer
        Dim i As Integer = GeneralInfo.GetNumberOfStages
        su.Add(New SoilReinforcement(i, s, x, y, x2, y2, BinaryResources.GetInt(1), BinaryResources.GetInt(1), GeneralInfo.ProjectInfo.UnitSystem))
        ' k is computed from the count after the add, so it is measured against the list's new
        ' length. The name is a decoded prefix followed by CStr(j + a table integer), and j stays
        ' 0 here.
        k = GeneralInfo.ControlPoints.Count - BinaryResources.GetInt(0)
        GeneralInfo.ControlPoints(k).Name = TextDecoder.Decode("", 61585) & CStr(j + BinaryResources.GetInt(0))
    End Sub
    ''' <summary>
    ''' Removes the item at index s. An out-of-range index raises an exception that is caught and
    ''' ignored, so the list stays unchanged.
    ''' </summary>
    Public Sub DeleteSoilReinforcement(ByRef GeneralInfo As List(Of SoilReinforcement), ByRef s As Integer)
        Try
            GeneralInfo.RemoveAt(s)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces one catalogue list on the project model with a single default entry: steel strips
    ''' for kind 0, geogrids in Connections for kind 1 and geotextiles for kind 2. Any other kind
    ''' changes nothing.
    ''' </summary>
    Public Sub CreateStructuralSections(ByRef sectionKind As Integer, ByRef Section As CountryLookup.ProjectModel)
        Select Case sectionKind
            Case 0
                Section.SteelStrips.Clear()
                Section.SteelStrips.Add(New ReinforcementLists.SteelStrip)
                Section.SteelStrips.Item(BinaryResources.GetInt(1)).Name = TextDecoder.Decode("", 60864)
                Section.SteelStrips.Item(BinaryResources.GetInt(1)).Width = BinaryResources.GetDouble(11)
                Section.SteelStrips.Item(BinaryResources.GetInt(1)).Ec = BinaryResources.GetDouble(1)

                Section.SteelStrips.Item(BinaryResources.GetInt(1)).SteelStripType = BinaryResources.GetInt(3)
                Section.SteelStrips.Item(BinaryResources.GetInt(1)).Rebar_mat_index = BinaryResources.GetInt(1)
                ' Ac is the product of Width and Ec, so it must come after both assignments above.
                Section.SteelStrips.Item(BinaryResources.GetInt(1)).Ac = Section.SteelStrips.Item(BinaryResources.GetInt(1)).Width * Section.SteelStrips.Item(BinaryResources.GetInt(1)).Ec
                ' Fy and E are copied from an entry of the project's Steel list, so that list must
                ' already hold the indexed entry.
                Section.SteelStrips.Item(BinaryResources.GetInt(1)).Fy = Section.Steel(BinaryResources.GetInt(1)).Ft(BinaryResources.GetInt(1))
                Section.SteelStrips.Item(BinaryResources.GetInt(1)).E = Section.Steel(BinaryResources.GetInt(1)).E
                ' When UnitSystem is above a table value, a converter between that table-given
                ' system and the project's system is built and applied to every item in the list,
                ' which here is only the new default.
                If Section.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then
                    Dim uc As UnitConversions.UnitConversion
                    uc = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), Section.GeneralInfo.UnitSystem)
                    For Each sss In Section.SteelStrips
                        sss.ModifyUnits_SteelStrip(uc, BinaryResources.GetInt(0) <> 0)
                    Next
                End If
            Case 1
                Section.Connections.Clear()
                ' The geogrid default goes into Connections. Its name and polymer are decoded
                ' strings, and its other properties are table defaults.
                Section.Connections.Add(New ReinforcementLists.GeoGrid)
                Section.Connections.Item(BinaryResources.GetInt(1)).Name = TextDecoder.Decode("", 58891)
                Section.Connections.Item(BinaryResources.GetInt(1)).Is_Unixial = BinaryResources.GetInt(1) <> 0
                Section.Connections.Item(BinaryResources.GetInt(1)).LL = BinaryResources.GetDouble(89)
                Section.Connections.Item(BinaryResources.GetInt(1)).LW = BinaryResources.GetDouble(93)

                Section.Connections.Item(BinaryResources.GetInt(1)).Polymer = TextDecoder.Decode("", 63586)

                Section.Connections.Item(BinaryResources.GetInt(1)).TJ = BinaryResources.GetDouble(17)
                Section.Connections.Item(BinaryResources.GetInt(1)).TLR = BinaryResources.GetDouble(7)
                Section.Connections.Item(BinaryResources.GetInt(1)).TTR = BinaryResources.GetDouble(616)
                Section.Connections.Item(BinaryResources.GetInt(1)).Uweight = BinaryResources.GetDouble(7)
                Section.Connections.Item(BinaryResources.GetInt(1)).AL = BinaryResources.GetDouble(617)
                Section.Connections.Item(BinaryResources.GetInt(1)).AT = BinaryResources.GetDouble(617)
                Section.Connections.Item(BinaryResources.GetInt(1)).WLR = BinaryResources.GetDouble(618)
                Section.Connections.Item(BinaryResources.GetInt(1)).WTR = BinaryResources.GetDouble(68)
                Section.Connections.Item(BinaryResources.GetInt(1)).carbon = BinaryResources.GetDouble(11)
                Section.Connections.Item(BinaryResources.GetInt(1)).ULS = BinaryResources.GetDouble(195)
                Section.Connections.Item(BinaryResources.GetInt(1)).J = BinaryResources.GetDouble(619)

                If Section.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then
                    Dim uc As UnitConversions.UnitConversion
                    uc = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), Section.GeneralInfo.UnitSystem)
                    For Each sss In Section.Connections
                        sss.ModifyUnits_GeoGrid(uc, BinaryResources.GetInt(0) <> 0)
                    Next
                End If
            Case 2
                Section.GeoTextiles.Clear()
                ' The GeoTextile constructor receives a flag derived from a table integer. Its
                ' properties are then filled with table defaults and decoded name and polymer
                ' text.
                Section.GeoTextiles.Add(New ReinforcementLists.GeoTextile(BinaryResources.GetInt(1) <> 0))
                Section.GeoTextiles.Item(BinaryResources.GetInt(1)).Name = TextDecoder.Decode("", 61083)
                Section.GeoTextiles.Item(BinaryResources.GetInt(1)).LL = BinaryResources.GetDouble(88)
                Section.GeoTextiles.Item(BinaryResources.GetInt(1)).LW = BinaryResources.GetDouble(620)
                Section.GeoTextiles.Item(BinaryResources.GetInt(1)).LTS = BinaryResources.GetDouble(137)
                Section.GeoTextiles.Item(BinaryResources.GetInt(1)).TTS = BinaryResources.GetDouble(87)
                Section.GeoTextiles.Item(BinaryResources.GetInt(1)).Strain = BinaryResources.GetDouble(85)
                Section.GeoTextiles.Item(BinaryResources.GetInt(1)).Creep = BinaryResources.GetDouble(621)
                Section.GeoTextiles.Item(BinaryResources.GetInt(1)).Polymer = TextDecoder.Decode("", 61153)
                Section.GeoTextiles.Item(BinaryResources.GetInt(1)).Uweight = BinaryResources.GetDouble(188)
                Section.GeoTextiles.Item(BinaryResources.GetInt(1)).J = BinaryResources.GetDouble(619)
                If Section.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then
                    Dim uc As UnitConversions.UnitConversion
                    uc = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(0), Section.GeneralInfo.UnitSystem)
                    For Each sss In Section.GeoTextiles
                        sss.ModifyUnits_Geotextile(uc, BinaryResources.GetInt(0) <> 0)
                    Next
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Seeds all three catalogues by calling CreateStructuralSections with three table-supplied
    ''' kind codes in turn, and each call clears only its own list.
    ''' </summary>
    Public Sub SetDefaultSoilreinforcement(ByRef nn As ProjectInfoHelper.ProjectInfo2, ByRef Section As CountryLookup.ProjectModel)
        Dim a As Integer = BinaryResources.GetInt(1)
        CreateStructuralSections(a, Section)
        a = BinaryResources.GetInt(0)
        CreateStructuralSections(a, Section)
        a = BinaryResources.GetInt(3)
        CreateStructuralSections(a, Section)
    End Sub
    ''' <summary>
    ''' For each control point, sets up its elements from the stage count, its own nDIV and its own
    ''' DesignLoad, then runs the structural calculation over all stages for that point. A Nothing
    ''' list is skipped. An exception at any point ends the loop silently, so points after it are
    ''' left as they were while earlier points are updated.
    ''' </summary>
    Public Sub SoilrEINF_SetElementsAll(ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef CPL As SoilCodeDefaults.SoilCodeSet, ByRef lc As Integer, ByRef Section As CountryLookup.ProjectModel)
        Dim stp As Integer
        If GeneralInfo.ControlPoints Is Nothing = False Then
            Try
                stp = GeneralInfo.ControlPoints.Count - BinaryResources.GetInt(0)
                Dim js As Integer
                Dim supp As Integer = GeneralInfo.GetNumberOfStages
                For js = BinaryResources.GetInt(1) To stp Step BinaryResources.GetInt(0)
                    GeneralInfo.ControlPoints(js).SetSoilReinfElements(supp, GeneralInfo.ControlPoints(js).nDIV, GeneralInfo.ControlPoints(js).DesignLoad)
                    GeneralInfo.ControlPoints(js).CalculateSTR_AllStages_OneSoilReinf(GeneralInfo, GeneralInfo.ControlPoints(js), CPL, lc, Section)
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' For load case LCase, computes skin frictions at each node, but only for control points whose
    ''' IsActive entry at that index is True. LCase is used directly as the stage index, so an
    ''' out-of-range value raises an exception that silently ends the loop.
    ''' </summary>
    Sub SoilReinf_SetUltSkin(ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef LCase As Integer, ByRef CPL As SoilCodeDefaults.SoilCodeSet, ByRef Load As List(Of EarthPressure.SoilLayer2), ByRef RunGeneral As BoringHelpers.Boring, ByRef CalcDS As Boolean, ByRef CalcGEO As Boolean, ByRef Section As CountryLookup.ProjectModel)
        If GeneralInfo.ControlPoints Is Nothing = False Then
            Dim stp As Integer
            Dim js As Integer
            Try
                stp = GeneralInfo.ControlPoints.Count - BinaryResources.GetInt(0)
                Dim supp As Integer = GeneralInfo.GetNumberOfStages
                For js = BinaryResources.GetInt(1) To stp Step BinaryResources.GetInt(0)
                    If GeneralInfo.ControlPoints(js).IsActive(LCase) Then
                        GeneralInfo.ControlPoints(js).SetSoilReinfSkinFrictionsAtEachNode(LCase, GeneralInfo, RunGeneral, Load, CPL, CalcDS, CalcGEO, Section, BinaryResources.GetInt(1))
                    End If
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Appends the section's reinforcements to sSoilReinf: a decoded opening token, the count, each
    ''' item's ToString output and a decoded closing token. Section is passed to ToString as the
    ''' separator between values.
    ''' </summary>
    Public Sub SoilReinfToString(ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef Section As String, ByRef sSoilReinf As String, ByRef Version As Double)
        Dim sError As String
        Dim iSteels As Integer
        Dim stp As Integer

        ' If ControlPoints is Nothing, reading Count throws and the handler sets iSteels to -1,
        ' which is still written as the count.
        Try
            iSteels = GeneralInfo.ControlPoints.Count - BinaryResources.GetInt(0)
        Catch ex As Exception
            iSteels = -1
        End Try
        sSoilReinf = sSoilReinf & TextDecoder.Decode("", 58303)
        sSoilReinf = sSoilReinf & iSteels & TextDecoder.Decode("", 60645)
        If iSteels >= BinaryResources.GetInt(1) Then
            For stp = BinaryResources.GetInt(1) To iSteels Step BinaryResources.GetInt(0)
                sError = GeneralInfo.ControlPoints(stp).ToString(Section, Version)
                sSoilReinf = sSoilReinf & sError
            Next
        End If
        sSoilReinf = sSoilReinf & TextDecoder.Decode("", 62796)
    End Sub
    ''' <summary>
    ''' Rebuilds ControlPoints from CurrStrArray, starting at position K, which advances as text is
    ''' read because it is passed by reference. Clear runs outside any Try, so a Nothing list raises
    ''' an exception. When Version is not above the table threshold, the list is left empty.
    ''' </summary>
    Public Sub SoilReinfFromString(ByRef CurrStrArray As String, ByRef K As Integer, ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef Section As String, ByRef Version As Double)
        GeneralInfo.ControlPoints.Clear()
        If Version > BinaryResources.GetDouble(622) Then
            ' The first field read is discarded. The second is parsed with CInt as the number of
            ' reinforcements, so a non-numeric field throws.
            UnitConversions.GetTextToCharNew(CurrStrArray, K, ChrW(BinaryResources.GetInt(24)))
            Dim iSoilReinf As Integer = CInt(UnitConversions.GetTextToCharNew(CurrStrArray, K, ChrW(BinaryResources.GetInt(24))))
            If iSoilReinf >= BinaryResources.GetInt(1) Then
                For stp As Integer = BinaryResources.GetInt(1) To iSoilReinf Step BinaryResources.GetInt(0)
                    ' Each item starts as a placeholder built entirely from table defaults and is
                    ' then filled by FromString. It is looked up by the loop counter, so the
                    ' counter has to equal the new item's list position, which holds when the
                    ' cleared list and the loop start at the same index.
                    GeneralInfo.ControlPoints.Add(New SoilReinforcement(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1)))
                    GeneralInfo.ControlPoints(stp).FromString(K, CurrStrArray, Section, Version)
                Next
            End If
            ' Reads one more field after the records, which moves K past it.
            UnitConversions.GetTextToCharNew(CurrStrArray, K)
        End If
    End Sub
End Module
