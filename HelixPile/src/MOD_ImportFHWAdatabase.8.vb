Imports System.Data.OleDb

Partial Module MOD_ImportFHWAdatabase

    ''' <summary>
    ''' Returns the index of a 30 MPa concrete material, reusing one when it exists. Otherwise it
    ''' writes a new entry at the next index after iConc, growing the Concrete array when needed.
    ''' </summary>
    Private Function SetMonotubeConcreteMaterial(ByRef iConc As Integer) As Integer
        Try
            Dim monotubeStrength As Double = 30.0 ' Typical monotube concrete strength in MPa

            ' Check if a suitable concrete material already exists
            For i As Integer = 0 To ModMain.Concrete.GetUpperBound(0)
                ' Any entry within 1 MPa of the target is reused whatever its name, so a 29.5 MPa
                ' material is returned as it stands and none of its other properties are changed.
                If Math.Abs(ModMain.Concrete(i).Fc - monotubeStrength) < 1.0 Then
                    Return i ' Use existing material
                End If
            Next

            ' Create new monotube concrete material
            iConc += 1
            ' The new slot is first filled with a copy of the previous last entry, so any field
            ' not set below takes that entry's value. iConc is then moved to the new last index.
            If iConc > ModMain.Concrete.GetUpperBound(0) Then
                ReDim Preserve ModMain.Concrete(ModMain.Concrete.GetUpperBound(0) + 1)
                Copy_Material(ModMain.Concrete(ModMain.Concrete.GetUpperBound(0) - 1), ModMain.Concrete(ModMain.Concrete.GetUpperBound(0)))
                iConc = ModMain.Concrete.GetUpperBound(0)
            End If

            ModMain.Concrete(iConc).Name = $"MT-C{monotubeStrength:F0}"
            ModMain.Concrete(iConc).Fc = monotubeStrength
            ' The modulus follows 4700·√fc, so 30 MPa gives about 25,743 MPa.
            ModMain.Concrete(iConc).E = 4700.0 * Math.Sqrt(monotubeStrength)
            ModMain.Concrete(iConc).FcTP = 10.0 ' Surface strength for monotube
            ModMain.Concrete(iConc).g = 24.0
            ModMain.Concrete(iConc).v = 0.2
            ModMain.Concrete(iConc).eru = 0.003

            Console.WriteLine($"Created monotube concrete material: {ModMain.Concrete(iConc).Name} with fc = {monotubeStrength} MPa, E = {ModMain.Concrete(iConc).E} MPa")
            Return iConc

        Catch ex As Exception
            Console.WriteLine($"Error setting monotube concrete material: {ex.Message}")
            ' On failure the counter may already have been advanced; it is returned as is, but
            ' never below 0.
            Return Math.Max(iConc, 0)
        End Try
    End Function

#Region "CREATE AND CHECK THE CONCRETE SECTIONS"

    ''' <summary>
    ''' Creates fallback concrete section when detailed data is not available
    ''' </summary>
    Private Function CreateDefaultConcreteSection(ByVal foundation As FHWAFoundation, ByVal targetUnitSystem As Integer, ByRef iConc As Integer) As ConcreteSection
        ' Create as drilled shaft by default
        Return CreateDrilledShaftSection(foundation, targetUnitSystem, iConc, -1)

    End Function

    ''' <summary>
    ''' Builds a square section. The side length comes from the first positive value among
    ''' SideLength, EquivalentDiameter and CoreDiameter, and defaults to 35.6 cm.
    ''' </summary>
    Private Function CreateSquareConcreteSection(ByVal foundation As FHWAFoundation, ByVal targetUnitSystem As Integer, ByRef iConc As Integer) As ConcreteSection
        Try

            ' Create basic concrete section
            Dim myConc As New ConcreteSection(0)

            ' Use FHWA field name for polyconcrete side length
            Dim sideLength As Double = 35.6 ' Default in cm
            Dim hasSideLength As Boolean = False

            If foundation.SectionProperties IsNot Nothing Then
                ' Handle equivalent diameter if that's what FHWA stores
                If foundation.SectionProperties.ContainsKey("SideLength") Then
                    Dim sideValue = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("SideLength")), "tbl_DescriptionPolyconcrete", "dbl_SideLength")
                    If sideValue.HasValue AndAlso sideValue.Value > 0 Then
                        ' Values above 1.5 are taken as centimetres, and smaller ones as metres:
                        ' 0.356 becomes 35.6 cm, while 35.6 is kept as 35.6 cm.
                        If sideValue.Value > 1.5 Then
                            sideLength = sideValue.Value ' Already in cm
                            hasSideLength = True
                        Else
                            sideLength = sideValue.Value * 100 ' Convert from m to cm
                            hasSideLength = True
                        End If
                        Console.WriteLine($"Converted polyconcrete side length: {foundation.SectionProperties("SideLength")} mm -> {sideLength} cm")
                    End If
                End If

                ' Only reached when no positive SideLength was found. Unlike SideLength, this
                ' value is always multiplied by 100.
                If Not hasSideLength AndAlso foundation.SectionProperties.ContainsKey("EquivalentDiameter") Then
                    ' If we only have equivalent diameter, use it as side length
                    Dim equivValue = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("EquivalentDiameter")), "tbl_DescriptionPolyconcrete", "dbl_EquivalentDiameter")
                    If equivValue.HasValue AndAlso equivValue.Value > 0 Then
                        sideLength = equivValue.Value * 100 ' Convert from m to cm
                        Console.WriteLine($"Used equivalent diameter as side length: {foundation.SectionProperties("EquivalentDiameter")} mm -> {sideLength} cm")
                        hasSideLength = True
                    End If
                End If

                ' Last fallback, also always scaled by 100. If all three fields are missing or
                ' non-positive, the 35.6 cm default stays.
                If Not hasSideLength AndAlso foundation.SectionProperties.ContainsKey("CoreDiameter") Then
                    ' If we only have core diameter, use it as side length
                    Dim equivValue = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("CoreDiameter")), "tbl_DescriptionPolyconcrete", "dbl_CoreDiameter")
                    If equivValue.HasValue AndAlso equivValue.Value > 0 Then
                        sideLength = equivValue.Value * 100 ' Convert from m to cm
                        hasSideLength = True
                        Console.WriteLine($"Converted polyconcrete side length: {foundation.SectionProperties("CoreDiameter")} mm -> {sideLength} cm")
                    End If
                End If
            End If
            ' Height, width and web are all set to the side length, so the section is a solid
            ' square. The name below is in mm: 35.6 cm gives "SQ356mm".
            myConc.Height = sideLength
            myConc.Type = SectionShape.HSS
            myConc.FlangeWidth = sideLength   ' Square section: width = height
            myConc.WebThickness = sideLength


            ' Set section dimensions
            myConc.Name = $"SQ{sideLength * 10:F0}mm"

            ' Reinforcement configuration for square sections
            myConc.RStop(0).Position2 = 4 ' 4 corner bars for square section
            myConc.RStop(0).CentreCoord = 7.5 ' 7.5 cm cover
            myConc.RStop(0).Bar = CountryLookup.Rebars(8)

            myConc.RSbot(0).Position2 = 4 ' Same as top
            myConc.RSbot(0).CentreCoord = 7.5
            myConc.RSbot(0).Bar = CountryLookup.Rebars(8)

            ' Add transverse reinforcement (spirals/ties)
            myConc.ShearSpacingVertical = 20 ' 20 cm spacing
            myConc.ShearRebar = CountryLookup.Rebars(2) ' Spiral bars

            ' The material is set before the rebar data is read. This call may advance iConc.
            myConc.ConcMatIndex = SetFHWAPolyconcreteMarerialFixed(foundation, iConc)

            ' Read actual rebar data
            If foundation.SectionProperties IsNot Nothing Then
                If foundation.SectionProperties.ContainsKey("ReinforcementTotalXArea") Then
                    Dim totalArea As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("ReinforcementTotalXArea")), "tbl_DescriptionPolyconcrete", "dbl_ReinforcementTotalXArea")
                    If totalArea.HasValue AndAlso totalArea.Value > 0 Then
                        Dim barArea As Double = myConc.RStop(0).Bar.SteelArea
                        If barArea > 0 Then
                            ' The bar count is rounded by CInt and clamped to 4..20. The top layer
                            ' gets the smaller half of an odd total: 7 bars gives 3 top and 4
                            ' bottom.
                            Dim totalBars As Integer = Math.Max(4, Math.Min(20, CInt(totalArea.Value / barArea)))
                            myConc.RStop(0).Position2 = totalBars \ 2
                            myConc.RSbot(0).Position2 = totalBars - myConc.RStop(0).Position2
                            Console.WriteLine($"Set reinforcement from total area: {totalBars} total bars")
                        End If
                    End If
                End If

                ' Extract reinforcement yield strength
                If foundation.SectionProperties.ContainsKey("ReinforcementYieldStrength") Then
                    Dim yieldStrength As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("ReinforcementYieldStrength")), "tbl_DescriptionPolyconcrete", "dbl_ReinforcementYieldStrength")
                    If yieldStrength.HasValue AndAlso yieldStrength.Value > 0 Then
                        Console.WriteLine($"Polyconcrete rebar yield strength: {yieldStrength.Value} MPa")
                        ' Note: This could be used for steel material property if needed
                    End If
                End If
            End If

            ' Calculate section properties
            myConc.Area = myConc.ReturnGrossConcreteArea()
            myConc.SetReinforcementLayerAreas()
            Return myConc

        Catch ex As Exception
            Console.WriteLine($"Error creating square concrete section: {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the index of a polyconcrete material. The strength comes from ConcreteStrength when
    ''' it is positive, and defaults to 28 MPa.
    ''' </summary>
    Private Function SetFHWAPolyconcreteMarerialFixed(ByVal foundation As FHWAFoundation, ByRef iConc As Integer) As Integer
        ' For polyconcrete, check section properties for strength
        Try
            Dim targetStrength As Double = 28 ' Default for polyconcrete

            ' Try to get strength from section properties
            If foundation.SectionProperties IsNot Nothing AndAlso foundation.SectionProperties.ContainsKey("ConcreteStrength") Then
                Dim strengthValue = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("ConcreteStrength")), "tbl_DescriptionPolyconcrete", "dbl_ConcreteStrength")
                If strengthValue.HasValue AndAlso strengthValue.Value > 0 Then
                    targetStrength = strengthValue.Value
                End If
            End If

            ' Check if existing polyconcrete material exists
            For i As Integer = 0 To ModMain.Concrete.GetUpperBound(0)
                ' A match within 1 MPa is returned at once. The record's modulus is then never
                ' applied to that existing entry.
                If Math.Abs(ModMain.Concrete(i).Fc - targetStrength) < 1.0 Then
                    Return i
                End If
            Next

            ' Create new polyconcrete material
            iConc += 1
            If iConc > ModMain.Concrete.GetUpperBound(0) Then
                ReDim Preserve ModMain.Concrete(ModMain.Concrete.GetUpperBound(0) + 1)
                Copy_Material(ModMain.Concrete(ModMain.Concrete.GetUpperBound(0) - 1), ModMain.Concrete(ModMain.Concrete.GetUpperBound(0)))
                iConc = ModMain.Concrete.GetUpperBound(0)
            End If

            ' Set polyconcrete properties
            ModMain.Concrete(iConc).Name = $"PC{targetStrength:F0}"
            ModMain.Concrete(iConc).Fc = targetStrength

            ' Try to get modulus from section properties
            If foundation.SectionProperties IsNot Nothing AndAlso foundation.SectionProperties.ContainsKey("ConcreteModulus") Then
                ' A positive modulus from the record is used. Otherwise 4700·√fc applies: 28 MPa
                ' gives about 24,870 MPa.
                Dim modulusValue = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("ConcreteModulus")), "tbl_DescriptionPolyconcrete", "dbl_ConcreteModulus")
                If modulusValue.HasValue AndAlso modulusValue.Value > 0 Then
                    ModMain.Concrete(iConc).E = modulusValue.Value
                Else
                    ModMain.Concrete(iConc).E = 4700.0 * Math.Sqrt(targetStrength)
                End If
            Else
                ModMain.Concrete(iConc).E = 4700.0 * Math.Sqrt(targetStrength)
            End If

            ' Handle prestress pressure if available
            If foundation.SectionProperties IsNot Nothing AndAlso foundation.SectionProperties.ContainsKey("PrestressPressure") Then
                Dim prestressValue = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("PrestressPressure")), "tbl_DescriptionPolyconcrete", "dbl_PrestressPressure")
                If prestressValue.HasValue AndAlso prestressValue.Value > 0 Then
                    Console.WriteLine($"Polyconcrete prestress pressure: {prestressValue.Value} kPa")
                    ' This could be used for advanced analysis
                End If
            End If

            ModMain.Concrete(iConc).FcTP = 10.0 ' Surface strength for polyconcrete
            ModMain.Concrete(iConc).g = 24.0    ' kN/m3
            ModMain.Concrete(iConc).v = 0.2     ' Poisson's ratio
            ModMain.Concrete(iConc).eru = 0.003 ' Ultimate strain

            Return iConc

        Catch ex As Exception
            Console.WriteLine($"Error setting polyconcrete material: {ex.Message}")
            Return Math.Max(iConc, 0)
        End Try
    End Function

    ''' <summary>
    ''' Builds a drilled shaft and then relabels it as octagonal. If the base section is Nothing,
    ''' the exception is swallowed and Nothing is returned.
    ''' </summary>
    Private Function CreateOctagonalConcreteSection(ByVal foundation As FHWAFoundation, ByVal targetUnitSystem As Integer, ByRef iConc As Integer) As ConcreteSection
        ' Create as octagonal section approximation
        Dim myConc As ConcreteSection = CreateDrilledShaftSection(foundation, targetUnitSystem, iConc, -1)
        Try
            ' Modify for octagonal shape
            myConc.Type = SectionShape.OCT_Pipe ' Use available type for octagonal
            ' The area is computed again because the gross area depends on the shape type that was
            ' just changed.
            myConc.Area = myConc.ReturnGrossConcreteArea()
        Catch ex As Exception
        End Try
        Return myConc
    End Function

    ''' <summary>
    ''' Builds a hollow circular section. Outer diameter defaults to 90 cm and wall thickness to 9
    ''' cm.
    ''' </summary>
    Private Function CreateHollowCylinderConcreteSection(ByVal foundation As FHWAFoundation, ByVal targetUnitSystem As Integer, ByRef iConc As Integer) As ConcreteSection
        Try

            Dim myConc As New ConcreteSection(0)

            ' Get dimensions from FHWA
            Dim outerDiameter As Double = 90.0 ' Default in cm
            Dim wallThickness As Double = 9 ' Default wall thickness

            If foundation.SectionProperties IsNot Nothing Then
                ' Get outer diameter
                If foundation.SectionProperties.ContainsKey("OuterDiameter") Then
                    ' The outer diameter must be resolved before the wall is derived from the
                    ' inner diameter, because that derivation uses it.
                    Dim outerValue = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("OuterDiameter")), "tbl_DescriptionCylinderConcrete", "dbl_OuterDiameter")
                    If outerValue.HasValue AndAlso outerValue.Value > 0 Then
                        outerDiameter = outerValue.Value * 100 ' Convert from m to cm
                    End If
                End If
                ' Get wall thickness or inner diameter
                If foundation.SectionProperties.ContainsKey("WallThickness") Then
                    Dim wallValue = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("WallThickness")), "tbl_DescriptionCylinderConcrete", "dbl_WallThickness")
                    If wallValue.HasValue AndAlso wallValue.Value > 0 Then
                        wallThickness = wallValue.Value * 100 ' Convert from m to cm
                    ElseIf foundation.SectionProperties.ContainsKey("InnerDiameter") Then
                        Dim innerValue = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("InnerDiameter")), "tbl_DescriptionCylinderConcrete", "dbl_InnerDiameter")
                        If innerValue.HasValue AndAlso innerValue.Value > 0 Then
                            ' Wall is half the difference of the diameters: 90 cm outer and 0.72 m
                            ' inner give 9 cm.
                            wallThickness = 0.5 * (outerDiameter - innerValue.Value * 100)
                        End If
                    End If
                ElseIf foundation.SectionProperties.ContainsKey("InnerDiameter") Then
                    Dim innerValue = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("InnerDiameter")), "tbl_DescriptionCylinderConcrete", "dbl_InnerDiameter")
                    If innerValue.HasValue AndAlso innerValue.Value > 0 Then
                        wallThickness = 0.5 * (outerDiameter - innerValue.Value * 100)
                    End If
                End If
            End If
            myConc.Height = outerDiameter
            ' The bore is never smaller than 10% of the outer diameter. A 90 cm pile with a 9 cm
            ' wall gives 72 cm, while a 50 cm wall would still give 9 cm.
            myConc.Dinside = Math.Max(outerDiameter - 2 * wallThickness, 0.1 * outerDiameter)
            myConc.Type = SectionShape.Circular_pipe

            ' Set section name
            myConc.Name = $"{GREEK_PHI}{outerDiameter * 10:F0}mm"

            ' Reinforcement configuration for pipe pile
            myConc.RStop(0).Position2 = 8 ' 8 bars
            myConc.RStop(0).CentreCoord = 9 ' 9 cm cover
            myConc.RStop(0).Bar = CountryLookup.Rebars(8)

            ' Add transverse reinforcement (spirals/ties)
            myConc.ShearSpacingVertical = 15 ' 15 cm spacing
            myConc.ShearRebar = CountryLookup.Rebars(2) ' Spiral bars

            myConc.ConcMatIndex = SetFHWAConcreteMaterialFixed(foundation, iConc)

            If foundation.SectionProperties IsNot Nothing Then
                If foundation.SectionProperties.ContainsKey("ReinforcementTotalXArea") Then
                    Dim totalArea As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("ReinforcementTotalXArea")), "tbl_DescriptionDrilledShaft", "dbl_ReinforcementTotalXArea")
                    If totalArea.HasValue AndAlso totalArea.Value > 0 Then
                        ' Get the area of the main bar size
                        Dim barArea As Double = myConc.RStop(0).Bar.SteelArea
                        If barArea > 0 Then
                            ' Only the top layer count is replaced here, rounded by CInt and
                            ' clamped to 4..20.
                            myConc.RStop(0).Position2 = Math.Max(4, Math.Min(20, CInt(totalArea.Value / barArea)))
                        End If
                    End If
                End If
                ' Extract reinforcement yield strength
                If foundation.SectionProperties.ContainsKey("ReinforcementYieldStrength") Then
                    Dim yieldStrength As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(CDbl(foundation.SectionProperties("ReinforcementYieldStrength")), "tbl_DescriptionDrilledShaft", "dbl_ReinforcementYieldStrength")
                    If yieldStrength.HasValue AndAlso yieldStrength.Value > 0 Then
                        Console.WriteLine($"Rebar yield strength: {yieldStrength.Value} MPa")
                    End If
                End If

            End If
            ' Calculate section properties
            myConc.Area = myConc.ReturnGrossConcreteArea()
            myConc.SetReinforcementLayerAreas()
            Return myConc

        Catch ex As Exception
            Console.WriteLine($"Error creating drilled shaft section: {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns one section per 3.66 m of pile, each with a larger diameter. On error it returns the
    ''' sections built so far, which may be an empty list but is never Nothing.
    ''' </summary>
    Private Function CreateStepTaperPileFromFHWA(ByVal foundation As FHWAFoundation) As Collections.Generic.List(Of ConcreteSection)
        Dim mySections As New Collections.Generic.List(Of ConcreteSection)

        Try
            ' Extract step taper specific parameters
            Dim fhwaDiameterTop As Double = foundation.StepTaperDiameter.GetValueOrDefault(0.4064) * 100 ' Convert m to cm
            Dim fhwaThickness As Double = foundation.StepTaperGauge.GetValueOrDefault(2.5)
            ' A missing flag gives False, so the pile is treated as not filled.
            Dim concreteFilled As Boolean = (foundation.StepTaperConcreteFilledYN?.ToUpper() = "Y")
            Dim steelModulus As Double = foundation.StepTaperModulus.GetValueOrDefault(200000.0)

            ' Calculate total length in meters
            Dim totalLengthM As Double = foundation.Length.GetValueOrDefault(0) / 1000 ' Convert mm to m
            ' Abs makes the fallback independent of which elevation is larger.
            If totalLengthM <= 0 Then
                ' Fallback: use ground-to-tip difference
                totalLengthM = Math.Abs((foundation.GroundElevation.GetValueOrDefault(0) - foundation.TipElevation.GetValueOrDefault(0)) / 100)
            End If

            ' Calculate number of sections based on FHWA standard uniform rod length of 12 feet (3.66 m)
            Dim fhwaSectionLength As Double = 3.66 ' 12 feet in meters
            ' CInt rounds to the nearest whole number: 10 m / 3.66 = 2.73 gives 3 sections, while
            ' 1.5 m gives 0 and is raised to 1 below.
            Dim numberOfSections As Integer = CInt(totalLengthM / fhwaSectionLength)

            ' Ensure at least 1 section
            numberOfSections = Math.Max(numberOfSections, 1)

            Console.WriteLine($"Creating {numberOfSections} step taper sections for {foundation.PileDesignation}")
            Console.WriteLine($"  Total Length: {totalLengthM:F2} m")
            Console.WriteLine($"  FHWA Top Diameter: {fhwaDiameterTop:F1} cm")
            Console.WriteLine($"  FHWA Thickness: {fhwaThickness:F1} cm")
            Console.WriteLine($"  Concrete Filled: {concreteFilled}")

            ' Create sections with a 2.5 cm diameter step per section
            For i As Integer = 1 To numberOfSections
                Dim myConc As New ConcreteSection(0)
                Dim mySteel As SteelBeamXml.SteelBeamSection = Nothing
                mySteel.Fy = ModMain.Steel(0).Fb
                mySteel.E = ModMain.Steel(0).E

                ' Step the diameter by 2.5 cm for each subsequent section
                Dim sectionDiameter As Double = fhwaDiameterTop + (i - 1) * 2.5
                Dim sectionThickness As Double = fhwaThickness
                ' Name the steel section
                mySteel.Name = "CHS" & Math.Round(sectionDiameter, 1) & "x" & Math.Round(sectionThickness, 1)
                mySteel.tP = sectionThickness
                SteelBeamHelpers.CalculateSteelbeamPipe(mySteel, sectionDiameter, sectionThickness)

                ' Configure concrete infill if applicable
                myConc.SteelSecHasConc = concreteFilled
                ' The infill height is the inner diameter: 40.64 − 2·2.5 = 35.64.
                myConc.Height = sectionDiameter - 2 * sectionThickness ' Inner diameter for concrete infill
                ' Create steel beam position (simplified for FHWA section)
                Dim mySTZxy As SectionModule.PositionedSteelBeam = Nothing
                mySTZxy.SteelSection = mySteel
                myConc.SteelBeams = New Generic.List(Of PositionedSteelBeam)
                myConc.SteelBeams.Add(mySTZxy)
                ' Set concrete material if filled
                myConc.ConcMatIndex = 0 ' Default concrete

                ' Configure section properties
                myConc.Type = 9 ' Pre-filled pipe type
                myConc.Name = $"Section {i} CHS{Math.Round(sectionDiameter, 1)}x{Math.Round(sectionThickness, 1)}"
                mySections.Add(myConc)

                Console.WriteLine($"  Section {i}: Diameter = {sectionDiameter:F1} cm, Thickness = {sectionThickness:F1} cm")
            Next

        Catch ex As Exception
            Console.WriteLine($"Error creating step taper pile for {foundation.PileDesignation}: {ex.Message}")
        End Try

        Return mySections
    End Function

    ''' <summary>
    ''' Starts from a drilled shaft section and changes only its name and top reinforcement. A
    ''' Nothing base is returned unchanged.
    ''' </summary>
    Private Function CreateAugerCastSectionEnhanced(ByVal foundation As FHWAFoundation, ByRef iConc As Integer, ByVal targetUnitSystem As Integer) As ConcreteSection
        ' Create as drilled shaft with auger cast specific modifications
        Try
            Dim myConc As ConcreteSection = CreateDrilledShaftSection(foundation, targetUnitSystem, iConc, -1)

            If myConc IsNot Nothing Then
                ' Modify section name to reflect auger cast
                myConc.Name = myConc.Name.Replace(GREEK_PHI, "AC-") ' Auger Cast

                ' Auger cast piles typically have different reinforcement patterns
                ' Usually fewer but larger bars or different spacing
                myConc.RStop(0).Position2 = Math.Max(4, myConc.RStop(0).Position2 \ 2)
                myConc.RStop(0).CentreCoord = 0.05
                ' Check for large bar size
                If MOD_Concrete.Rebars.Length > 6 Then
                    myConc.RStop(0).Bar = CountryLookup.Rebars(6) ' Larger bar size
                End If

                Console.WriteLine($"Created auger cast section: {myConc.Name}")
            End If

            Return myConc

        Catch ex As Exception
            Console.WriteLine($"Error creating auger cast section: {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first timber entry whose name contains "timber" or "wood" in any case. Otherwise
    ''' it writes a new entry, growing the Timber array the same way as the concrete helpers.
    ''' </summary>
    Private Function SetTimberMaterialProperties(ByRef iConc As Integer) As Integer
        Try
            ' Check if timber material already exists
            For i As Integer = 0 To ModMain.Timber.GetUpperBound(0)
                If ModMain.Timber(i).Name.ToLower().Contains("timber") OrElse
               ModMain.Timber(i).Name.ToLower().Contains("wood") Then
                    Return i
                End If
            Next

            ' Create new timber material
            iConc += 1
            If iConc > ModMain.Timber.GetUpperBound(0) Then
                ReDim Preserve ModMain.Timber(ModMain.Timber.GetUpperBound(0) + 1)
                Copy_Material(ModMain.Timber(ModMain.Timber.GetUpperBound(0) - 1), ModMain.Timber(ModMain.Timber.GetUpperBound(0)))
                iConc = ModMain.Timber.GetUpperBound(0)
            End If

            ' Set timber properties (Douglas Fir - Larch typical values)
            ModMain.Timber(iConc).Name = "Timber-DF"
            ModMain.Timber(iConc).Fc = 22.9       ' MPa - Compression parallel
            ModMain.Timber(iConc).Fb = 35.0       ' MPa - Bending
            ModMain.Timber(iConc).Fv = 2.6        ' MPa - Shear parallel
            ModMain.Timber(iConc).E = 10350.0     ' MPa - Modulus of elasticity
            ModMain.Timber(iConc).FcTP = 10.0
            ModMain.Timber(iConc).v = 0.35        ' Poisson's ratio
            ModMain.Timber(iConc).g = 5.5

            Return iConc

        Catch ex As Exception
            Console.WriteLine($"Error setting timber material: {ex.Message}")
            Return Math.Max(iConc, 0)
        End Try
    End Function

    Private Sub ApplyFHWAConstructionEffects(ByRef ds As SummaryTableBuilder.DesignSection, ByVal remarks As String)

        ' remarks must not be Nothing; ToLower is called on it without a check.
        Dim lCmt As String = remarks.ToLower

        ' "not base grouted" also contains "base grouted", so the negation has to be excluded
        ' here. That case is then handled by the next branch.
        If lCmt.Contains("base grouted") AndAlso Not lCmt.Contains("not base grouted") Then
            ' Base grouted pipe
            ds.Stages(0).GeneralInfo.ConsiderDisturbanceEffects = False
            ds.Stages(0).GeneralInfo.ConsiderCustomTipResponse = True
            ds.Stages(0).GeneralInfo.mTipBaseResistance = 3.3
            ds.Stages(0).GeneralInfo.mTipElasticResponse = 4.0
            ds.Name &= " (base grouted)"
        ElseIf lCmt.Contains("not base grouted") Then
            ds.Stages(0).GeneralInfo.ConsiderDisturbanceEffects = True
            ds.Stages(0).GeneralInfo.ConsiderCustomTipResponse = False
            ds.Stages(0).GeneralInfo.mTipBaseResistance = 1.0
            ds.Stages(0).GeneralInfo.mTipElasticResponse = 1.0
        ElseIf (lCmt.Contains("void") And lCmt.Contains("base")) Then
            ds.Stages(0).GeneralInfo.BearingCapacityFormulation = 6
            ' Voided base
            ds.Stages(0).GeneralInfo.ConsiderCustomTipResponse = True
            ' A tiny factor is used instead of zero, which leaves almost no tip resistance.
            ds.Stages(0).GeneralInfo.mTipBaseResistance = 0.0001
            ds.Stages(0).GeneralInfo.mTipElasticResponse = 1.0
            ds.Name &= " (voided base)"
        End If
    End Sub

    ''' <summary>
    ''' Set pile geometry from FHWA data with proper field mapping
    ''' </summary>
    Private Sub SetFHWAPileGeometryFixed(ByRef pile As MOD_PileClass.Pile,
                                    ByVal foundation As FHWAFoundation)

        ' Set total length from FHWA data
        ' FHWA uses "Length" for total length
        If foundation.Length.HasValue And foundation.EmbeddedLength.HasValue Then
            ' When the total length is shorter than the embedded length and is positive, the two
            ' values are exchanged, so Length ends up the larger one.
            If foundation.Length < foundation.EmbeddedLength Then
                'in case of complistion depth less than embedded length, switch them
                If foundation.Length > 0 Then
                    Dim helper As Double = foundation.Length.Value
                    foundation.Length = foundation.EmbeddedLength.Value
                    foundation.EmbeddedLength = helper
                End If
            End If
        End If
        If foundation.Length.HasValue Then
            Dim totalLength As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
            foundation.Length, "tbl_DeepFoundation", "dbl_TotalLength")
            If totalLength.HasValue AndAlso totalLength.Value > 0 Then
                ' Lfix must hold the total length before the casing is subtracted below.
                pile.MyPile.Lfix = totalLength.Value
                Console.WriteLine($"Converted pile length: {foundation.Length} mm -> {totalLength.Value} m")
            End If
        End If
        'get the casing depth
        ' FHWA uses "PermanentCasedLength" for casing depth
        If foundation.PermanentCasedLength.HasValue Then
            Dim casingDepth As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                foundation.PermanentCasedLength, "tbl_DeepFoundation", "dbl_PermanentCasedLength")
            If casingDepth.HasValue AndAlso casingDepth.Value > 0 Then
                pile.MyPile.Lfree = casingDepth.Value
                ' Lfix becomes the length below the casing: a 20 m pile with 3 m of casing gives
                ' 17 m. If no total length was set, the subtraction applies to whatever Lfix held
                ' before.
                pile.MyPile.Lfix -= pile.MyPile.Lfree
                Console.WriteLine($"Converted casing length: {foundation.PermanentCasedLength} mm -> {casingDepth.Value} m")
            End If
        Else
            ' Only an absent casing value sets 0.1. A casing value that is present but not
            ' positive leaves Lfree unchanged.
            pile.MyPile.Lfree = 0.1
        End If
        ' A non-positive length becomes 15 m. A length between 0 and 1 m is raised to 1 m by the
        ' next check, so 0.5 m becomes 1 m.
        If pile.MyPile.Lfix <= 0 Then
            pile.MyPile.Lfix = 15 ' Default to 15 m if not specified
        End If
        If pile.MyPile.Lfix < 1 Then
            pile.MyPile.Lfix = 1 ' Minimum pile length
        End If
    End Sub

#End Region

    ' ConcreteSection.Type of the imported concrete piles: 0 the solid square (flange width = web thickness, as the
    ' sections form reads it) and 18 the round section with a bore (Dinside), as the default pile section sets it.
    ' No file numbers the octagonal section; it takes 1, the next number after the square.
    Private Enum SectionShape
        HSS = 0
        OCT_Pipe = 1
        Circular_pipe = 18
    End Enum
End Module
