Partial Module BoreholeImport

    Partial Public Class BoreholeRowExtractor

        ''' <summary>
        ''' Turns one imported pile record into a list of analysis sections and returns it as
        ''' Object; the list always holds List(Of Object) items wrapped by
        ''' SteelBeamHelpers.addConcreteSectiontoNonhelical. Along the way it writes install method,
        ''' elevation, angle and related flags onto lpSection.MyPile, and may add or overwrite
        ''' entries in CountryLookup.Project3D.Concrete. IdConc is ByRef, so the caller gets back
        ''' the last concrete slot used and the next call continues from it.
        ''' </summary>
        Public Function ImportPileNonHelicalSection(ByRef Sec As PileRecord, ByRef lpSection As MOD_PileClass.Pile, ByRef sSoilProf As BoringHelpers.Boring, ByRef IdConc As Integer) As Object

            ' Gates the shape-based PileType overrides inside the category block further down; it
            ' starts True and nothing here sets it False.
            Dim AutoEstimateElasticProperties As Boolean = True

            ' Base section that every SectionMode 0 path fills in; any over-size section is copied
            ' from it.
            Dim ImportedPLsection As New ConcreteSection(0)

            If Sec.Name3.ToLower.StartsWith("circular") Then AutoEstimateElasticProperties = True

            ' The pile and its section both take their name from the record Id.
            lpSection.MyPile.Name = Sec.Id
            ' Starting type; the category, name and shape checks below may overwrite it in turn,
            ' so the last matching check decides the type.
            Dim PileType As Integer = 4
            ImportedPLsection.Name = Sec.Id

            ' Type 0 selects the H-section build and 1 selects the pipe build when the steel
            ' branch runs; the shape check below sets 1 for tubes.
            Dim targetSteel As SteelBeamSection = Nothing
            targetSteel.Type = 0

            If Sec.Category.ToLower.StartsWith(TextDecoder.Decode("", 59801)) Or Sec.Category.ToLower.StartsWith(TextDecoder.Decode("", 57715)) Then
                lpSection.MyPile.PileInstallMethod = 1
            End If

            Dim SectionMode As Integer = 0
            Dim ConcreteUpon As Boolean = False
            Dim AddOverSection As Boolean = False

            ' Every driven-style setting is made only inside this block: install method 2, tip
            ' plug condition 1, the permanent precast case, the concrete fill flag, the tube steel
            ' type and SectionMode 1.
            If Sec.Category.ToLower.StartsWith(TextDecoder.Decode("", 60002)) Then
                lpSection.MyPile.PileInstallMethod = 2
                lpSection.MyPile.PileTipPlugCondition = 1
                If Sec.Category.ToLower.Contains(TextDecoder.Decode("", 60748)) Then
                    lpSection.MyPile.IsPermanent = True
                    PileType = 0
                    lpSection.MyPile.PrecastTypeDriven = 1
                ElseIf Sec.Category.ToLower.Contains(TextDecoder.Decode("", 63628)) And Sec.Category.ToLower.Contains("circular") Then
                    ' ConcreteUpon is set only when both the category marker and "circular"
                    ' appear; it matters later only for a pipe steel section, where it marks the
                    ' pipe as concrete filled.
                    ConcreteUpon = True
                End If

                ' The Shape <> "" guard skips empty shapes. A shape starting with "tube" switches
                ' the steel builder to the pipe path.
                If Sec.Shape <> "" AndAlso Sec.Shape.ToLower.StartsWith("tube") Then
                    PileType = 4
                    targetSteel.Type = 1
                End If

                ' A name match sends the record to the steel branch. The shape checks that follow
                ' can still replace that type, because they run later.
                If Sec.Name3.ToLower.StartsWith(TextDecoder.Decode("", 63065)) Then
                    PileType = BinaryResources.GetInt(20)
                End If

                ' SectionMode 1 replaces the single section with a series of stepped pipe segments
                ' in the Select below.
                If Sec.Category.ToLower.Contains(TextDecoder.Decode("", 59521)) Then
                    SectionMode = 1
                End If

                If AutoEstimateElasticProperties AndAlso Sec.Shape IsNot Nothing Then
                    If Sec.Shape.ToLower.StartsWith(TextDecoder.Decode("", 58670)) Then
                        PileType = BinaryResources.GetInt(19)
                    End If
                    If Sec.Shape.ToLower.Contains(TextDecoder.Decode("", 58734)) Or Sec.Shape.ToLower.Contains(TextDecoder.Decode("", 58837)) Then
                        PileType = 0
                    End If
                End If
            End If

            If Sec.Category.ToLower.StartsWith(TextDecoder.Decode("", 61226)) Then
                lpSection.MyPile.PileInstallMethod = 5
            End If

            If Sec.Category.ToLower.StartsWith(TextDecoder.Decode("", 57827)) Then
                lpSection.MyPile.PileInstallMethod = 6
                Dim CategoryText As String = Sec.Category.ToLower
                Dim DrilledInType As Integer = 0
                ' Scans drilled-in descriptions 1 to GetInt(19) and keeps the first one the
                ' lowercased category contains. If none match, PileTypeDD stays 0.
                For k As Integer = 1 To BinaryResources.GetInt(19)
                    If CategoryText.Contains(MOD_Helical.Helical_Pile.GetDrilledInDescription(k).ToLower) Then
                        DrilledInType = k
                        Exit For
                    End If
                Next
                lpSection.MyPile.PileTypeDD = DrilledInType
                PileType = 4
                ' Every drilled-in type except 5 asks for a second, larger section built from
                ' Sec.Weight after the base section is added.
                If DrilledInType <> 5 Then
                    AddOverSection = True
                End If
            End If

            ' Z comes from Sec.Width when present. Otherwise it takes the EL of soil layer index 1
            ' of the boring, so the profile must have at least that layer.
            If Not Sec.Width.HasValue Then
                lpSection.MyPile.Z = sSoilProf.Layers(1).EL
            Else
                lpSection.MyPile.Z = Sec.Width.Value
            End If
            lpSection.MyPile.Angle = BinaryResources.GetDouble(198)

            ' Strength and modulus come from the first steel material in CountryLookup.Steel and
            ' are used by both steel builders below.
            targetSteel.Fy = CountryLookup.Steel(0).BaseStrength
            targetSteel.E = CountryLookup.Steel(0).ElasticModulus

            Dim sectionCollection As New List(Of Object)

            ' Mode 0 returns one section, plus an optional over-size one. Mode 1 returns the
            ' segment series. Only these two values are ever assigned.
            Select Case SectionMode
                Case 0

                    Dim SteelpLayerOver As PositionedSteelBeam

                    ' PileType equal to GetInt(20) builds a steel section. Any other value builds
                    ' a concrete section with rebar layers.
                    Select Case PileType
                        Case BinaryResources.GetInt(20)

                            Select Case targetSteel.Type
                                Case 0
                                    ' H-section: Sec.Dimension is read as depth and Sec.Weight as
                                    ' flange width, both scaled by GetDouble(88). Sec.Perimeter is
                                    ' read as area, scaled by GetDouble(236).
                                    targetSteel.Name = TextDecoder.Decode("", 62180) & Sec.Dimension & "x" & Sec.Weight
                                    targetSteel.Section = targetSteel.Name
                                    targetSteel.D = Sec.Dimension * BinaryResources.GetDouble(88)
                                    targetSteel.bf = Sec.Weight * BinaryResources.GetDouble(88)
                                    targetSteel.A = Sec.Perimeter * BinaryResources.GetDouble(236)
                                    If Sec.Stiffness.HasValue Then
                                        targetSteel.tf = Sec.Stiffness * BinaryResources.GetDouble(88)
                                        targetSteel.tw = Sec.Stiffness * BinaryResources.GetDouble(88)
                                    End If
                                    ' If Stiffness gave no thickness, tf is still 0.
                                    ' GetFlangeThickness then estimates it from the section built
                                    ' so far, and the web is set equal to the flange.
                                    If targetSteel.tf = 0 Then
                                        targetSteel.tf = GetFlangeThickness(targetSteel)
                                        targetSteel.tw = targetSteel.tf
                                    End If
                                    ' Derived H-section properties are filled in only after depth,
                                    ' width, area and thicknesses are set, so this call must stay
                                    ' last in the case.
                                    SteelBeamXml.SetHsteelBeamProperties(targetSteel)

                                Case 1
                                    ' Pipe wall thickness is chosen in order: Stiffness first,
                                    ' then a value back-computed from the area given in Perimeter,
                                    ' then the GetDouble(50) default if both give 0.
                                    Dim dWi As Double = Sec.Dimension * BinaryResources.GetDouble(88)
                                    Dim thick As Double = 0
                                    If Sec.Stiffness.HasValue Then
                                        thick = Sec.Stiffness * BinaryResources.GetDouble(88)
                                    End If
                                    If thick = 0 And Sec.Perimeter.HasValue Then
                                        targetSteel.A = Sec.Perimeter * BinaryResources.GetDouble(236)
                                        thick = StrutFunctions.GetPipeThickness(dWi, targetSteel.A)
                                    End If
                                    If thick = 0 Then thick = BinaryResources.GetDouble(50)

                                    ' The name uses diameter and wall rounded to one decimal. For
                                    ' example, dWi 219.08 and thick 8.18 give "P219.1x8.2".
                                    targetSteel.Name = "P" & Math.Round(dWi, 1) & "x" & Math.Round(thick, 1)
                                    targetSteel.tP = thick

                                    SteelBeamHelpers.CalculateSteelbeamPipe(targetSteel, dWi, thick)
                            End Select

                            ImportedPLsection.SteelSecHasConc = False

                            SteelpLayerOver = New PositionedSteelBeam With {.SteelSection = targetSteel}
                            ImportedPLsection.SteelBeams = New List(Of PositionedSteelBeam)
                            ImportedPLsection.SteelBeams.Add(SteelpLayerOver)
                            ImportedPLsection.Type = PileType
                            ' A filled pipe's concrete height is the steel depth less
                            ' GetDouble(11) wall thicknesses, and SteelSecHasConc tells later
                            ' routines that the pipe holds concrete.
                            If targetSteel.Type = 1 Then
                                If ConcreteUpon Then
                                    ImportedPLsection.Height = targetSteel.D - BinaryResources.GetDouble(11) * targetSteel.tP
                                    ImportedPLsection.SteelSecHasConc = True
                                End If
                            End If

                        Case Else

                            ' A missing Dimension is filled with a default. For PileType 4 or
                            ' GetInt(19), only Dimension is set. Otherwise Weight is filled too,
                            ' because the rectangular case below reads Weight as the width.
                            If Not Sec.Dimension.HasValue Then
                                If PileType = 4 OrElse PileType = BinaryResources.GetInt(19) Then
                                    Sec.Dimension = BinaryResources.GetDouble(111)
                                Else
                                    Sec.Dimension = BinaryResources.GetDouble(489)
                                    Sec.Weight = BinaryResources.GetDouble(489)
                                End If
                            End If

                            ' Section height is the record Dimension scaled by GetDouble(88), the
                            ' same factor the steel paths use.
                            ImportedPLsection.Height = Sec.Dimension * BinaryResources.GetDouble(88)

                            ImportedPLsection.Type = PileType
                            ' Shear reinforcement defaults to rebar index 2 at spacing
                            ' GetDouble(96) for every concrete type.
                            ImportedPLsection.ShearSpacingVertical = BinaryResources.GetDouble(96)
                            ImportedPLsection.ShearRebar = CountryLookup.Rebars(2)

                            ' A positive Stiffness turns the section into hollow type GetInt(18):
                            ' web and flange both get the wall thickness, and Dinside is Height
                            ' less GetDouble(11) walls. Type was already stored above, so the
                            ' Select below writes it again where needed. Exceptions are swallowed,
                            ' which leaves the solid section as it was.
                            If Sec.Stiffness.HasValue Then
                                If Sec.Stiffness > 0 Then
                                    Try
                                        Dim WallThickness As Double = Sec.Stiffness * BinaryResources.GetDouble(88)
                                        If WallThickness > 0 Then
                                            PileType = BinaryResources.GetInt(18)
                                            ImportedPLsection.WebThickness = WallThickness
                                            ImportedPLsection.FlangeThickness = WallThickness
                                            ImportedPLsection.Dinside = ImportedPLsection.Height - BinaryResources.GetDouble(11) * WallThickness
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If

                            ' The rebar layout follows the final PileType. Types 4 and 8 and type
                            ' 7 get one layer in RStop(0). Every other type gets top and bottom
                            ' layers and Type 0.
                            Select Case PileType
                                Case 4, 8
                                    With ImportedPLsection
                                        .Name = GeometryHelpers.ConfigTextTwo & Math.Round(.Height * BinaryResources.GetDouble(85), 1)
                                        .RStop(0).Position2 = BinaryResources.GetDouble(93)
                                        .RStop(0).CentreCoord = BinaryResources.GetDouble(85)
                                        .RStop(0).Bar = CountryLookup.Rebars(BinaryResources.GetInt(19))
                                        .Type = PileType

                                        ' For "mast" names, the concrete section also carries an
                                        ' embedded pipe named "FRP60x10.1" with steel type 5 and
                                        ' Fy GetDouble(660). The section Type switches to
                                        ' GetInt(20) with SteelSecHasConc set, so it is handled as
                                        ' a composite.
                                        If Sec.Name3.ToLower.Contains("mast") Then
                                            .Name &= "_both"
                                            .UseUserRebars = True
                                            Dim steelBeamFRP As New SteelBeamSection
                                            SteelBeamHelpers.CalculateSteelbeamPipe(steelBeamFRP, BinaryResources.GetDouble(60), BinaryResources.GetDouble(101))
                                            steelBeamFRP.Fy = BinaryResources.GetDouble(660)
                                            steelBeamFRP.E = CountryLookup.Steel(0).ElasticModulus
                                            steelBeamFRP.Name = "FRP60x10.1"
                                            steelBeamFRP.Type = 5

                                            Dim targetFRP As New PositionedSteelBeam With {
                                                .SteelSection = steelBeamFRP
                                            }
                                            .SteelBeams = New List(Of PositionedSteelBeam)
                                            .SteelBeams.Add(targetFRP)
                                            .Type = BinaryResources.GetInt(20)
                                            .SteelSecHasConc = True
                                        End If

                                    End With

                                Case 7
                                    With ImportedPLsection
                                        .Name = GeometryHelpers.ConfigTextTwo & Math.Round(.Height * BinaryResources.GetDouble(85), 1)
                                        .RStop(0).Position2 = BinaryResources.GetDouble(93)
                                        .RStop(0).CentreCoord = BinaryResources.GetDouble(85)
                                        .RStop(0).Bar = CountryLookup.Rebars(BinaryResources.GetInt(19))
                                        .Type = PileType
                                    End With

                                Case Else
                                    ' Rectangular case: flange width and web thickness both come
                                    ' from Sec.Weight. The name reads "Pcl_" plus height and width
                                    ' scaled by GetDouble(85) and rounded to one decimal.
                                    ImportedPLsection.FlangeWidth = Sec.Weight * BinaryResources.GetDouble(88)
                                    ImportedPLsection.WebThickness = Sec.Weight * BinaryResources.GetDouble(88)

                                    ImportedPLsection.Name = "Pcl_" & Math.Round(ImportedPLsection.Height * BinaryResources.GetDouble(85), 1) & "x" & Math.Round(ImportedPLsection.FlangeWidth * BinaryResources.GetDouble(85), 1)
                                    ImportedPLsection.RStop(0).Position2 = BinaryResources.GetDouble(15)
                                    ImportedPLsection.RStop(0).CentreCoord = BinaryResources.GetDouble(85)
                                    ImportedPLsection.RStop(0).Bar = CountryLookup.Rebars(BinaryResources.GetInt(19))
                                    ImportedPLsection.RSbot(0).Position2 = BinaryResources.GetDouble(15)
                                    ImportedPLsection.RSbot(0).CentreCoord = BinaryResources.GetDouble(85)
                                    ImportedPLsection.RSbot(0).Bar = CountryLookup.Rebars(BinaryResources.GetInt(19))

                                    ImportedPLsection.Type = 0

                            End Select

                            ' This is the default concrete material, with a negative IdConc
                            ' clamped to index 0. The grade or manufacturer lookups below may
                            ' replace it.
                            ImportedPLsection.ConcMatIndex = Math.Max(IdConc, 0)

                            ' Concrete strength source, in order: a numeric Grade, then the first
                            ' two characters of Grade, then ExtractConcreteStrength on
                            ' Manufacturer when Grade is empty or Nothing.
                            If Sec.Grade IsNot Nothing Then
                                If Sec.Grade <> "" Then

                                    Try
                                        Dim cv As Double
                                        ' For example, Grade "32" parses to 32. The loop does not
                                        ' exit early, so if several materials have
                                        ' CompressiveStrength 32, the last matching index wins.
                                        If Double.TryParse(Sec.Grade, cv) Then
                                            Dim PileIntegerID As Double = cv
                                            Dim sw As Boolean = False

                                            For j As Integer = 0 To CountryLookup.Project3D.Concrete.GetUpperBound(0)
                                                If CountryLookup.Project3D.Concrete(j).CompressiveStrength = PileIntegerID Then
                                                    sw = True
                                                    ImportedPLsection.ConcMatIndex = j
                                                End If
                                            Next
                                            ' If no material has this strength, IdConc moves to
                                            ' the next slot. When that slot is still inside the
                                            ' array, the existing entry there is renamed and
                                            ' re-valued rather than a new one appended.
                                            If Not sw Then
                                                IdConc = IdConc + 1
                                                If IdConc > CountryLookup.Project3D.Concrete.GetUpperBound(0) Then
                                                    Dim Upbound As Integer = CountryLookup.Project3D.Concrete.GetUpperBound(0)
                                                    Upbound += 1
                                                    ' The array grows by one, and Copy_Material gives
                                                    ' the new entry the previous entry's properties
                                                    ' before strength, name and modulus are set.
                                                    ReDim Preserve CountryLookup.Project3D.Concrete(Upbound)
                                                    MaterialRoutines.Copy_Material(CountryLookup.Project3D.Concrete(Upbound - 1), CountryLookup.Project3D.Concrete(Upbound))
                                                    CountryLookup.Project3D.Concrete(Upbound).Name = Sec.Grade
                                                    IdConc = Upbound
                                                End If
                                                ' The final name is "C" plus the strength, for
                                                ' example "C32". The modulus is GetDouble(3269)
                                                ' times (strength / GetDouble(85)) raised to
                                                ' GetDouble(5).
                                                CountryLookup.Project3D.Concrete(IdConc).Name = "C" & PileIntegerID
                                                CountryLookup.Project3D.Concrete(IdConc).CompressiveStrength = PileIntegerID
                                                CountryLookup.Project3D.Concrete(IdConc).ElasticModulus = BinaryResources.GetDouble(3269) * (CountryLookup.Project3D.Concrete(IdConc).CompressiveStrength / BinaryResources.GetDouble(85)) ^ BinaryResources.GetDouble(5)
                                                ImportedPLsection.ConcMatIndex = IdConc
                                            End If
                                        Else
                                            ' For a grade such as "40MPa", TryParse fails and the
                                            ' first two characters "40" are converted to Double
                                            ' implicitly. A grade shorter than two characters, or
                                            ' a non-numeric prefix, throws. The Catch below
                                            ' swallows it and keeps the earlier ConcMatIndex.
                                            Dim PileFloatID As Double = Sec.Grade.Substring(0, 2)
                                            If Double.TryParse(PileFloatID, cv) Then
                                                Dim sw As Boolean = False
                                                For j As Integer = 0 To CountryLookup.Project3D.Concrete.GetUpperBound(0)
                                                    If CountryLookup.Project3D.Concrete(j).CompressiveStrength = PileFloatID Then
                                                        sw = True
                                                        ImportedPLsection.ConcMatIndex = j
                                                    End If
                                                Next
                                                If Not sw Then
                                                    IdConc = IdConc + 1
                                                    If IdConc > CountryLookup.Project3D.Concrete.GetUpperBound(0) Then
                                                        Dim Upbound As Integer = CountryLookup.Project3D.Concrete.GetUpperBound(0)
                                                        Upbound += 1
                                                        ReDim Preserve CountryLookup.Project3D.Concrete(Upbound)
                                                        MaterialRoutines.Copy_Material(CountryLookup.Project3D.Concrete(Upbound - 1), CountryLookup.Project3D.Concrete(Upbound))
                                                        CountryLookup.Project3D.Concrete(Upbound).Name = Sec.Grade
                                                        IdConc = Upbound
                                                    End If
                                                    CountryLookup.Project3D.Concrete(IdConc).Name = "C" & PileFloatID
                                                    CountryLookup.Project3D.Concrete(IdConc).CompressiveStrength = PileFloatID
                                                    CountryLookup.Project3D.Concrete(IdConc).ElasticModulus = BinaryResources.GetDouble(3269) * (CountryLookup.Project3D.Concrete(IdConc).CompressiveStrength / BinaryResources.GetDouble(85)) ^ BinaryResources.GetDouble(5)
                                                    ImportedPLsection.ConcMatIndex = IdConc
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                ElseIf Sec.Manufacturer IsNot Nothing AndAlso Sec.Manufacturer <> "" Then

                                    ' Only a strength above 0 is used, so if
                                    ' ExtractConcreteStrength finds nothing usable the default
                                    ' material index stays.
                                    Dim ConcStrength As Double = ExtractConcreteStrength(Sec.Manufacturer)
                                    If ConcStrength > 0 Then
                                        Dim sw As Boolean = False
                                        For j As Integer = 0 To CountryLookup.Project3D.Concrete.GetUpperBound(0)
                                            If CountryLookup.Project3D.Concrete(j).CompressiveStrength = ConcStrength Then
                                                sw = True
                                                ImportedPLsection.ConcMatIndex = j
                                            End If
                                        Next
                                        If Not sw Then
                                            IdConc = IdConc + 1
                                            If IdConc > CountryLookup.Project3D.Concrete.GetUpperBound(0) Then
                                                Dim Upbound As Integer = CountryLookup.Project3D.Concrete.GetUpperBound(0)
                                                Upbound += 1
                                                ReDim Preserve CountryLookup.Project3D.Concrete(Upbound)
                                                MaterialRoutines.Copy_Material(CountryLookup.Project3D.Concrete(Upbound - 1), CountryLookup.Project3D.Concrete(Upbound))
                                                CountryLookup.Project3D.Concrete(Upbound).Name = Sec.Grade
                                                IdConc = Upbound
                                            End If

                                            CountryLookup.Project3D.Concrete(IdConc).Name = "C" & ConcStrength
                                            CountryLookup.Project3D.Concrete(IdConc).CompressiveStrength = ConcStrength
                                            CountryLookup.Project3D.Concrete(IdConc).ElasticModulus = BinaryResources.GetDouble(3269) * (CountryLookup.Project3D.Concrete(IdConc).CompressiveStrength / BinaryResources.GetDouble(85)) ^ BinaryResources.GetDouble(5)
                                            ImportedPLsection.ConcMatIndex = IdConc
                                        End If
                                    End If
                                End If
                            ElseIf Sec.Manufacturer IsNot Nothing AndAlso Sec.Manufacturer <> "" Then

                                Dim ConcStrength As Double = ExtractConcreteStrength(Sec.Manufacturer)
                                If ConcStrength > 0 Then
                                    Dim sw As Boolean = False
                                    For j As Integer = 0 To CountryLookup.Project3D.Concrete.GetUpperBound(0)
                                        If CountryLookup.Project3D.Concrete(j).CompressiveStrength = ConcStrength Then
                                            sw = True
                                            ImportedPLsection.ConcMatIndex = j
                                        End If
                                    Next
                                    If Not sw Then
                                        IdConc = IdConc + 1
                                        If IdConc > CountryLookup.Project3D.Concrete.GetUpperBound(0) Then
                                            Dim Upbound As Integer = CountryLookup.Project3D.Concrete.GetUpperBound(0)
                                            Upbound += 1
                                            ReDim Preserve CountryLookup.Project3D.Concrete(Upbound)
                                            MaterialRoutines.Copy_Material(CountryLookup.Project3D.Concrete(Upbound - 1), CountryLookup.Project3D.Concrete(Upbound))
                                            CountryLookup.Project3D.Concrete(Upbound).Name = Sec.Grade
                                            IdConc = Upbound
                                        End If

                                        CountryLookup.Project3D.Concrete(IdConc).Name = "C" & ConcStrength
                                        CountryLookup.Project3D.Concrete(IdConc).CompressiveStrength = ConcStrength
                                        CountryLookup.Project3D.Concrete(IdConc).ElasticModulus = BinaryResources.GetDouble(3269) * (CountryLookup.Project3D.Concrete(IdConc).CompressiveStrength / BinaryResources.GetDouble(85)) ^ BinaryResources.GetDouble(5)
                                        ImportedPLsection.ConcMatIndex = IdConc
                                    End If
                                End If
                            End If

                            ' Gross area and the reinforcement layer areas are computed after
                            ' geometry, rebar layers and material are final, because they depend
                            ' on all of them.
                            ImportedPLsection.Area = ImportedPLsection.ReturnGrossConcreteArea(0)
                            ImportedPLsection.SetReinforcementLayerAreas()

                    End Select

                    ' The base section is added first in mode 0, whether the steel or concrete
                    ' branch built it, so any over-size section is always second in the list.
                    sectionCollection.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(ImportedPLsection))

                    If AddOverSection Then
                        ' Sec.Weight is read as the outer diameter of the over-size section,
                        ' scaled by GetDouble(88). The section is added only when the diameter is
                        ' positive and larger than the base Height.
                        If Sec.Weight.HasValue Then
                            Dim OverDiameter As Double = 0
                            If Double.TryParse(CStr(Sec.Weight.Value), OverDiameter) Then
                                OverDiameter *= BinaryResources.GetDouble(88)
                                If OverDiameter > 0 And OverDiameter > ImportedPLsection.Height Then
                                    Dim ImportedPLsectionOver As New ConcreteSection(0)
                                    ' The over-size section starts as a copy of the base section,
                                    ' so rebar, material and type carry over; only name, height
                                    ' and area are then reset.
                                    ImportedPLsection.Copy(ImportedPLsectionOver)
                                    ImportedPLsectionOver.Name = TextDecoder.Decode("", 63441) & GeometryHelpers.ConfigTextTwo & Math.Round(OverDiameter * BinaryResources.GetDouble(85), 1) & TextDecoder.Decode("", 60517)
                                    ImportedPLsectionOver.Height = OverDiameter
                                    ImportedPLsectionOver.Area = ImportedPLsection.ReturnGrossConcreteArea(0)
                                    ImportedPLsectionOver.SetReinforcementLayerAreas()

                                    sectionCollection.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(ImportedPLsectionOver))
                                End If
                            End If
                        End If
                    End If

                    Return sectionCollection

                Case 1

                    ' Width and Height must both have values, or .Value throws. The segment count
                    ' is their difference divided by GetDouble(3268), rounded by CInt and kept at
                    ' least 1. For example, a difference of 2.6 times the step gives 3 segments,
                    ' and anything under half a step gives 1.
                    Dim SegmentCount As Integer = Math.Max(CInt((Sec.Width - Sec.Height).Value / BinaryResources.GetDouble(3268)), 1)
                    For SegmentIndex As Integer = 1 To SegmentCount
                        Dim SegmentSection As New ConcreteSection(0)
                        Dim SegmentSteel As New SteelBeamSection
                        SegmentSteel.Fy = CountryLookup.Steel(0).BaseStrength
                        SegmentSteel.E = CountryLookup.Steel(0).ElasticModulus

                        ' Segment diameters grow linearly: segment 1 has diameter GetDouble(306),
                        ' and each later segment adds GetDouble(101). Every wall is GetDouble(101)
                        ' thick.
                        Dim SegmentDiameter As Double = BinaryResources.GetDouble(306) + (SegmentIndex - 1) * BinaryResources.GetDouble(101)
                        Dim SegmentThickness As Double = BinaryResources.GetDouble(101)

                        SegmentSteel.Name = "P" & Math.Round(SegmentDiameter, 1) & "x" & Math.Round(SegmentThickness, 1)
                        SegmentSteel.tP = SegmentThickness
                        SteelBeamHelpers.CalculateSteelbeamPipe(SegmentSteel, SegmentDiameter, SegmentThickness)

                        ' Each segment is a bare steel pipe with no concrete. It takes whatever
                        ' PileType the category checks left.
                        SegmentSection.SteelSecHasConc = False
                        Dim SegmentBeam As New PositionedSteelBeam With {.SteelSection = SegmentSteel}
                        SegmentSection.SteelBeams = New List(Of PositionedSteelBeam)
                        SegmentSection.SteelBeams.Add(SegmentBeam)
                        SegmentSection.Type = PileType
                        ' The name suffix uses SegmentIndex + 1, so the first segment's number is
                        ' 2, followed by the rounded pipe size.
                        SegmentSection.Name = TextDecoder.Decode("", 59467) & (SegmentIndex + 1) & "P" & Math.Round(SegmentDiameter, 1) & "x" & Math.Round(SegmentThickness, 1)

                        sectionCollection.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(SegmentSection))
                    Next

                    Return sectionCollection

            End Select

        End Function

    End Class

End Module
