Imports System.Data.SqlClient
Imports OpenTK.Graphics.OpenGL
Imports Microsoft.Office.Interop

Partial Module MOD_ImportFHWAdatabase

#Region "FHWA Section Creation Methods"

    ''' <summary>
    ''' Creates a steel pipe section from FHWA foundation data
    ''' </summary>
    Private Function CreateSteelPipeSection(foundation As FHWAFoundation, targetUnitSystem As Integer) As ConcreteSection
        Try
            ' Create new concrete section (blank concrete section to avoid issues)
            Dim section As New ConcreteSection(0)

            ' Create steel beam object with default steel properties
            Dim steelBeam As New SteelBeamXml.SteelBeamSection()
            steelBeam.Fy = ModMain.Steel(0).Fb  ' Default steel yield strength
            ' The modulus is capped at 200100 both here and when it is taken from the data, so the
            ' beam never exceeds that value.
            steelBeam.E = Math.Min(ModMain.Steel(0).E, 200100)  ' Default steel modulus
            steelBeam.Type = 1  ' Pipe type

            ' Set default pipe properties (can be updated from FHWA data if available)
            Dim outerDiameter As Double = 30.0  ' Default outer diameter in cm
            Dim wallThickness As Double = 1.5   ' Default wall thickness in cm
            Dim isConcreteFilled As Boolean = False  ' Default to not concrete filled

            ' Try to get section properties from FHWA data
            If foundation.SectionProperties IsNot Nothing Then
                ' Convert outer diameter using unit conversion
                If foundation.SectionProperties.ContainsKey("OuterDiameter") Then
                    ' If a field holds DBNull, CDbl throws and the function returns Nothing
                    ' through the catch below.
                    Dim outerDiam = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("OuterDiameter")),
                    "tbl_DescriptionSteelPipe", "dbl_OuterDiameter")

                    If outerDiam.HasValue AndAlso outerDiam.Value > 0 Then
                        ' Multiplying by 100 treats the converted value as meters, e.g. 0.3239
                        ' becomes 32.39 cm. A missing or non-positive result keeps the 30 cm
                        ' default.
                        outerDiameter = outerDiam.Value * 100  ' Convert from meters to centimeters
                    End If
                End If

                ' Convert wall thickness using unit conversion
                If foundation.SectionProperties.ContainsKey("WallThickness") Then
                    Dim wallThick = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("WallThickness")),
                    "tbl_DescriptionSteelPipe", "dbl_WallThickness")

                    If wallThick.HasValue AndAlso wallThick.Value > 0 Then
                        wallThickness = wallThick.Value * 100  ' Convert from meters to centimeters
                    End If
                    ' Runs whenever the key is present, including when the conversion failed and
                    ' the 1.5 cm default remains.
                    wallThickness = Math.Round(wallThickness, 4)
                End If

                ' Check concrete filled status
                If foundation.SectionProperties.ContainsKey("ConcreteFilledYN") Then
                    Dim concreteFilledValue As String = CStr(foundation.SectionProperties("ConcreteFilledYN")).ToUpper()
                    ' Only "Y" or "YES", in any letter case, marks the pipe as filled. Any other
                    ' text leaves it unfilled.
                    isConcreteFilled = (concreteFilledValue = "Y" Or concreteFilledValue = "YES")
                End If

                ' Convert steel yield strength including unit conversion
                If foundation.SectionProperties.ContainsKey("SteelYieldStrength") Then
                    Dim fy = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("SteelYieldStrength")),
                    "tbl_DescriptionSteelPipe", "dbl_SteelYieldStrength")

                    If fy.HasValue AndAlso fy.Value > 0 Then
                        steelBeam.Fy = fy.Value
                    End If
                End If

                ' Convert steel modulus including unit conversion
                If foundation.SectionProperties.ContainsKey("SteelModulus") Then
                    Dim E = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("SteelModulus")),
                    "tbl_DescriptionSteelPipe", "dbl_SteelModulus")

                    If E.HasValue AndAlso E.Value > 0 Then
                        steelBeam.E = E.Value
                        ' Ensure we don't accidentally exceed the modulus from steel.inf
                        steelBeam.E = Math.Min(steelBeam.E, 200100)
                    End If
                End If
            End If

            ' Try to derive wall thickness from cross-sectional area if available and thickness not already set
            If wallThickness = 0 AndAlso foundation.SectionProperties?.ContainsKey("CrossSectionArea") Then

                Dim area = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                CDbl(foundation.SectionProperties("CrossSectionArea")),
                "tbl_DescriptionSteelPipe", "dbl_CrossSectionArea")

                If area.HasValue Then
                    wallThickness = GetPipeThickness(outerDiameter, area.Value)
                End If
            End If

            ' Ensure we have a valid wall thickness
            If wallThickness <= 0 Then
                ' The name is built after this fallback, so it always shows a positive thickness.
                ' For example, 32.39 cm by 1.27 cm gives "CHS324x13".
                wallThickness = 1.0  ' Default 1cm if we couldn't determine it
            End If

            ' Set name and other basic properties
            steelBeam.Name = $"CHS{outerDiameter * 10:F0}x{wallThickness * 10:F0}"  ' Circular Hollow Section
            steelBeam.tP = wallThickness

            ' Calculate derived section properties using the InterfaceAdditionalFunctions method
            SteelBeamHelpers.CalculateSteelbeamPipe(steelBeam, outerDiameter, wallThickness)

            ' Set pipe properties
            section.SteelSecHasConc = isConcreteFilled

            ' Create positioned steel beam and add to section
            Dim pbm As New PositionedSteelBeam()
            pbm.SteelSection = steelBeam
            ' The list is replaced, so the section holds exactly this one beam.
            section.SteelBeams = New List(Of PositionedSteelBeam)
            section.SteelBeams.Add(pbm)

            ' Set appropriate section type (SteelPipe = 9)
            section.Type = 9  ' SteelPipe

            ' Handle concrete filling
            If isConcreteFilled Then
                ' For example, a D of 32.39 cm and a tP of 1.27 cm leave 29.85 cm for the concrete
                ' core.
                section.Height = steelBeam.D - 2 * steelBeam.tP  ' Inner diameter for concrete area
                section.SteelSecHasConc = True

                ' Set concrete properties for filled pipe
                section.Type = 9  ' SteelPipeFilled
                section.SteelSecHasConc = True

                ' Note: Concrete material info could be extracted from FHWA data if available
                ' For now we'll just leave concrete material at default
                If foundation.SectionProperties?.ContainsKey("ConcreteStrength") Then
                    Dim fc = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("ConcreteStrength")),
                    "tbl_DescriptionSteelPipe", "dbl_ConcreteStrength")
                End If
            End If

            ' Set section name
            section.Name = steelBeam.Name

            Return section

        Catch ex As Exception
            ' Failures are only written to the console, so callers must handle a Nothing result.
            Console.WriteLine($"Error creating steel pipe section: {ex.Message}")
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Creates a drilled shaft concrete section from FHWA foundation data
    ''' </summary>
    Private Function CreateDrilledShaftSection(foundation As FHWAFoundation, targetUnitSystem As Integer, ByRef iConc As Integer, Optional UserDiameterCM As Double = -1) As ConcreteSection
        Try
            Dim section As New ConcreteSection(0)

            ' Get diameter from FHWA data
            Dim shaftDiameter As Double = 90.0  ' Default diameter in cm

            If foundation.SectionProperties IsNot Nothing Then
                If foundation.SectionProperties.ContainsKey("DiameterMain") Then
                    Dim diameter = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("DiameterMain")),
                    "tbl_DescriptionDrilledShaft", "dbl_DiameterMain")

                    If diameter.HasValue AndAlso diameter.Value > 0 Then
                        shaftDiameter = diameter.Value * 100  ' Convert from meters to centimeters
                    End If
                End If
            End If

            ' Allow user to override diameter (for drilled shafts only)
            If UserDiameterCM > 0 Then
                ' The user diameter is applied after the data, so any positive value wins. The
                ' default of -1, or any value of zero or less, keeps the data value or the 90 cm
                ' default.
                shaftDiameter = UserDiameterCM
            End If

            ' Set section properties
            section.Height = shaftDiameter  ' Diameter in cm
            section.Type = 4  ' Drilled Shaft
            ' A 90 cm shaft gets GREEK_PHI followed by "900mm". CreateAugerCastSection replaces
            ' that GREEK_PHI prefix, so it must stay at the front of the name.
            section.Name = $"{GeometryHelpers.GREEK_PHI}{shaftDiameter * 10:F0}mm"  ' Name with diameter in mm

            ' Set default reinforcing
            section.RStop(0).Position2 = 8
            section.RStop(0).CentreCoord = 9
            section.RStop(0).Bar = CountryLookup.Rebars(8)
            section.ShearSpacingVertical = 15
            section.ShearRebar = CountryLookup.Rebars(2)


            ' Set material properties
            section.ConcMatIndex = SetFHWAConcreteMaterialFixed(foundation, iConc)

            ' If reinforcement information is available, update the section
            If foundation.SectionProperties IsNot Nothing Then
                If foundation.SectionProperties.ContainsKey("ReinforcementTotalXArea") Then
                    Dim rebarArea = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("ReinforcementTotalXArea")),
                    "tbl_DescriptionDrilledShaft", "dbl_ReinforcementTotalXArea")

                    If rebarArea.HasValue AndAlso rebarArea.Value > 0 Then
                        Dim rebarAreaOneBar As Double = section.RStop(0).Bar.SteelArea
                        If rebarAreaOneBar > 0 Then
                            ' CInt rounds to the nearest whole bar (ties to even), and the count
                            ' is kept within 4 to 20. For example, a total area of 60 over a bar
                            ' area of 5.1 is 11.76, which gives 12 bars. The one-bar area comes
                            ' from Rebars(8) assigned above, so this must stay after that
                            ' assignment.
                            section.RStop(0).Position2 = Math.Max(4, Math.Min(20, CInt(rebarArea.Value / rebarAreaOneBar)))
                        End If

                    End If
                End If

                If foundation.SectionProperties.ContainsKey("ReinforcementYieldStrength") Then
                    Dim fyRebar = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("ReinforcementYieldStrength")),
                    "tbl_DescriptionDrilledShaft", "dbl_ReinforcementYieldStrength")

                    If fyRebar.HasValue AndAlso fyRebar.Value > 0 Then
                        ' No property set on section.Rv to store yield strength in this implementation
                        Console.WriteLine($"Rebar yield strength: {fyRebar.Value} MPa")
                    End If
                End If

            End If

            ' Set section A
            section.Area = section.ReturnGrossConcreteArea(0)
            ' Runs after the bar count is final, so the layer areas match the count chosen from
            ' the data.
            section.SetReinforcementLayerAreas()

            Return section

        Catch ex As Exception
            Console.WriteLine($"Error creating drilled shaft section: {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates an auger cast pile section from FHWA foundation data
    ''' </summary>
    Private Function CreateAugerCastSection(foundation As FHWAFoundation, targetUnitSystem As Integer, ByRef iConc As Integer) As ConcreteSection
        ' Auger cast sections are similar to drilled shafts but with some differences
        ' For now, we'll use the drilled shaft creation logic and modify as needed
        Dim section = CreateDrilledShaftSection(foundation, targetUnitSystem, iConc)

        ' Adjust for auger cast specific properties if needed
        If section IsNot Nothing Then
            ' Modify name to indicate it's an auger cast section
            Dim replaceThisByGreekPhiSign As String = section.Name.Replace(GeometryHelpers.GREEK_PHI, "AC-")
            ' The prefix swap relies on the drilled shaft name starting with GREEK_PHI, so a 90 cm
            ' shaft ends up named "AC-900mm".
            section.Name = replaceThisByGreekPhiSign

            ' Auger cast piles typically have less reinforcement than bored piles
            section.RStop(0).Position2 = Math.Max(4, section.RStop(0).Position2 \ 2)  ' Use half the usual bars
        End If

        ' The bar count is halved with integer division and kept at 4 or more, e.g. 12 bars become
        ' 6 and 7 become 4. A Nothing from the drilled shaft step is returned unchanged.
        Return section
    End Function

    ''' <summary>
    ''' Creates timber sections (handles tapered piles by creating multiple sections)
    ''' </summary>
    Private Function CreateTimberSections(foundation As FHWAFoundation, targetUnitSystem As Integer) As List(Of ConcreteSection)
        Dim sections As New List(Of ConcreteSection)

        Try
            ' Get tip and top diameters from FHWA data
            Dim topDiameter As Double = 30.0  ' Default top diameter in cm
            Dim tipDiameter As Double = 30.0  ' Default tip diameter in cm
            Dim foundTopDiameter As Boolean = False
            Dim foundTipDiameter As Boolean = False

            If foundation.SectionProperties IsNot Nothing Then
                Console.WriteLine($"Timber pile {foundation.PileDesignation} section properties count: {foundation.SectionProperties.Count}")

                For Each prop In foundation.SectionProperties
                    Console.WriteLine($"  Property: {prop.Key} = {prop.Value}")
                Next

                ' Check for TopDiameter
                If foundation.SectionProperties.ContainsKey("TopDiameter") Then
                    Dim topDiamValue = foundation.SectionProperties("TopDiameter")
                    If topDiamValue IsNot Nothing AndAlso Not IsDBNull(topDiamValue) Then
                        Dim topDiam = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                        CDbl(topDiamValue),
                        "tbl_DescriptionTimber", "dbl_TopDiameter")

                        If topDiam.HasValue AndAlso topDiam.Value > 0 Then
                            ' Rounding to 0.1 cm happens before the range checks and the taper
                            ' test.
                            topDiameter = Math.Round(topDiam.Value * 100, 1)  ' Convert to cm and round to 1 decimal
                            foundTopDiameter = True
                            Console.WriteLine($"Converted timber top diameter: {topDiamValue} mm -> {topDiameter} cm")
                        End If
                    End If
                End If

                ' Check for TipDiameter
                If foundation.SectionProperties.ContainsKey("TipDiameter") Then
                    Dim tipDiamValue = foundation.SectionProperties("TipDiameter")
                    If tipDiamValue IsNot Nothing AndAlso Not IsDBNull(tipDiamValue) Then
                        Dim tipDiam = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                        CDbl(tipDiamValue),
                        "tbl_DescriptionTimber", "dbl_TipDiameter")

                        If tipDiam.HasValue AndAlso tipDiam.Value > 0 Then
                            tipDiameter = Math.Round(tipDiam.Value * 100, 1)  ' Convert to cm and round to 1 decimal
                            foundTipDiameter = True
                            Console.WriteLine($"Converted timber tip diameter: {tipDiamValue} mm -> {tipDiameter} cm")
                        End If
                    End If
                End If
            Else
                Console.WriteLine($"Warning: No section properties found for timber pile {foundation.PileDesignation}")
            End If

            ' Ensure reasonable diameter values
            If topDiameter < 15 Then topDiameter = 30.0  ' If less than 15 cm, use default 30 cm
            ' Out-of-range values are replaced rather than held at the bound. Under 15 cm becomes
            ' 30 cm and over 80 cm becomes 60 cm, while anything from 15 to 80 cm is kept as is.
            If topDiameter > 80 Then topDiameter = 60.0  ' If more than 80 cm, cap at 60 cm
            If tipDiameter < 15 Then tipDiameter = 30.0  ' If less than 15 cm, use default 30 cm
            If tipDiameter > 80 Then tipDiameter = 60.0  ' If more than 80 cm, cap at 60 cm

            ' Determine if this is a tapered pile (different tip and top diameters)
            Dim isTapered As Boolean = (foundTipDiameter AndAlso foundTopDiameter AndAlso Math.Abs(tipDiameter - topDiameter) > 2.0)

            ' A pile counts as tapered only when both diameters came from the data and still
            ' differ by more than 2 cm after the range checks. Otherwise one section is built from
            ' the top diameter.
            If isTapered Then
                ' Create multiple sections for a tapered pile
                Console.WriteLine($"Creating tapered timber pile {foundation.PileDesignation}: Top = {topDiameter * 10} mm, Tip = {tipDiameter * 10} mm")

                ' Section 1: Top of pile
                Dim topSection = CreateSingleTimberSection(foundation, topDiameter, $"Timber-Top-{topDiameter * 10:F0}mm")
                If topSection IsNot Nothing Then
                    sections.Add(topSection)
                End If

                ' Section 2: Tip of pile (bottom)
                Dim tipSection = CreateSingleTimberSection(foundation, tipDiameter, $"Timber-Tip-{tipDiameter * 10:F0}mm")
                If tipSection IsNot Nothing Then
                    sections.Add(tipSection)
                End If

                Console.WriteLine($"Created {sections.Count} timber sections for tapered pile {foundation.PileDesignation}")
            Else
                ' Single uniform section
                Console.WriteLine($"Creating uniform timber pile {foundation.PileDesignation}: Diameter = {topDiameter * 10} cm")

                ' Use the top diameter as the representative diameter for uniform piles
                Dim uniformSection = CreateSingleTimberSection(foundation, topDiameter, $"Timber-{topDiameter * 10:F0}mm")
                If uniformSection IsNot Nothing Then
                    sections.Add(uniformSection)
                End If
            End If

        Catch ex As Exception
            Console.WriteLine($"Error creating timber sections for {foundation.PileDesignation}: {ex.Message}")
            ' Fallback: create a single default timber section
            Dim defaultSection = CreateSingleTimberSection(foundation, 0.3, "Timber-Default-300mm")
            If defaultSection IsNot Nothing Then
                sections.Add(defaultSection)
            End If
        End Try

        ' The list can come back empty when every call to CreateSingleTimberSection returned
        ' Nothing.
        Return sections
    End Function

    ''' <summary>
    ''' Creates a single timber section segment
    ''' </summary>
    Private Function CreateSingleTimberSection(foundation As FHWAFoundation, diameter As Double, sectionName As String) As ConcreteSection
        Try
            Dim section As New ConcreteSection(0)

            ' Set section properties
            section.Height = diameter  ' Diameter in cm
            section.Type = 10  ' Timber
            section.Name = sectionName

            section.ConcMatIndex = 0
            section.RStop(0).Position2 = 0
            section.RSbot(0).Position2 = 0
            section.ShearSpacingVertical = 0
            section.ShearRebar = CountryLookup.Rebars(0)

            '------- Timber properties
            section.Area = (diameter ^ 2) * Math.PI / 4
            ' Every timber section points at Timber(0), and ModifyTimberForTimber rewrites that
            ' entry on each call, so the last foundation processed sets the material for all of
            ' them. The area above is πd²/4, e.g. 30 cm gives 706.9 cm².
            section.TimberMatIndex = 0
            ModifyTimberForTimber(section.TimberMatIndex, foundation)

            Console.WriteLine($"Created timber section: {section.Name} with diameter {diameter} m")
            Return section

        Catch ex As Exception
            Console.WriteLine($"Error creating single timber section: {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sets the timber material properties for FHWA timber piles
    ''' </summary>
    Private Sub ModifyTimberForTimber(concIndex As Integer, foundation As FHWAFoundation)
        Try
            ' Set basic timber material properties for FHWA timber piles
            ' Using standard timber design values
            ModMain.Timber(concIndex).Name = "Timber-DF"  ' Douglas Fir as default (most common for FHWA piles)

            ' Set compression strength (parallel to grain) - typical for Douglas Fir
            ModMain.Timber(concIndex).Fc = 23  ' 23 MPa typical for Douglas Fir
            ModMain.Timber(concIndex).Fb = 35  ' Bending strength estimate
            ModMain.Timber(concIndex).Fv = 2.6  ' Shear strength estimate
            ModMain.Timber(concIndex).E = 12000  ' Modulus of elasticity - 12 GPa for Douglas Fir

            ' Timber tension resistance (may be an array - set first element)
            If ModMain.Timber(concIndex).Ft IsNot Nothing Then
                ' Ft is only written when the array exists; otherwise the tension value keeps
                ' whatever it already held.
                ModMain.Timber(concIndex).Ft(0) = 40  ' Tension strength
            End If

            ModMain.Timber(concIndex).FcTP = 100  ' Compression perpendicular to grain
            ModMain.Timber(concIndex).v = 0.35    ' Poisson's ratio for timber
            ModMain.Timber(concIndex).g = 5.5     ' Unit weight kN/m³
            ModMain.Timber(concIndex).eru = 0.01  ' Ultimate strain

            ' Try to get timber properties from FHWA data if available
            If foundation.SectionProperties IsNot Nothing Then
                ' Look for timber-specific properties in FHWA data
                If foundation.SectionProperties.ContainsKey("Strength") Then
                    ' Convert strength including unit conversion
                    Dim strength = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("Strength")),
                    "tbl_DescriptionTimber", "dbl_Strength")

                    ' Only a positive converted value replaces the default Fc, and Fb and Fv are
                    ' then derived from it below.
                    If strength.HasValue AndAlso strength.Value > 0 Then
                        ModMain.Timber(concIndex).Fc = strength.Value
                    End If
                End If

                If foundation.SectionProperties.ContainsKey("Modulus") Then
                    ' Convert modulus including unit conversion
                    Dim modulus = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("Modulus")),
                    "tbl_DescriptionTimber", "dbl_Modulus")

                    If modulus.HasValue AndAlso modulus.Value > 0 Then
                        ModMain.Timber(concIndex).E = modulus.Value
                    End If
                End If

                ' Check for unit weight (timber property in FHWA)
                If foundation.SectionProperties.ContainsKey("UnitWeight") Then
                    Dim unitWeight = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("UnitWeight")),
                    "tbl_DescriptionTimber", "dbl_UnitWeight")

                    If unitWeight.HasValue AndAlso unitWeight.Value > 0 Then
                        ModMain.Timber(concIndex).g = unitWeight.Value
                        Console.WriteLine($"Converted timber unit weight: {foundation.SectionProperties("UnitWeight")} → {unitWeight.Value} kN/m³")
                    End If
                End If
            End If

            ' Update bending and shear properties based on compression strength
            ModMain.Timber(concIndex).Fb = ModMain.Timber(concIndex).Fc  ' Bending typically similar to compression for timber
            ' Fb and Fv are recomputed from the final Fc, so the 35 and 2.6 set above never
            ' survive. With the default Fc of 23, Fb becomes 23 and Fv becomes 5.75.
            ModMain.Timber(concIndex).Fv = 0.25 * ModMain.Timber(concIndex).Fb  ' Shear typically ~25% of bending

            Console.WriteLine($"Final timber material properties: fc={ModMain.Timber(concIndex).Fc / 1000} MPa, E={ModMain.Timber(concIndex).E / 1000000} GPa, γ={ModMain.Timber(concIndex).g} kN/m³")

        Catch ex As Exception
            ' An exception here leaves the material partly updated, and the caller gets no signal.
            Console.WriteLine($"Error setting timber material properties: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a monotube pile section (hollow steel pipe) from FHWA foundation data
    ''' Handles both uniform and tapered monotubes by creating multiple segments
    ''' </summary>
    ''' <param name="foundation">FHWA foundation data</param>
    ''' <param name="targetUnitSystem">Target unit system (0=US, 1=Metric)</param>
    ''' <returns>List of concrete sections representing monotube segments</returns>
    Private Function CreateMonotubeSections(foundation As FHWAFoundation, targetUnitSystem As Integer, ByRef iConc As Integer) As List(Of ConcreteSection)
        Dim sections As New List(Of ConcreteSection)

        Try
            ' Get monotube dimensions from FHWA data
            Dim topDiameter As Double = 35.56  ' Default top diameter in cm (14 inches)
            Dim tipDiameter As Double = 20.32  ' Default tip diameter in cm (8 inches)
            Dim wallThickness As Double = 0.376 ' Default wall thickness in cm
            Dim foundTopDiameter As Boolean = False
            Dim foundTipDiameter As Boolean = False

            If foundation.SectionProperties IsNot Nothing Then
                Console.WriteLine($"Monotube pile {foundation.PileDesignation} section properties count: {foundation.SectionProperties.Count}")

                For Each prop In foundation.SectionProperties
                    Console.WriteLine($"  Property: {prop.Key} = {prop.Value}")
                Next

                ' Check for TopDiameter
                If foundation.SectionProperties.ContainsKey("TopDiameter") Then
                    Dim topDiamValue = foundation.SectionProperties("TopDiameter")
                    If topDiamValue IsNot Nothing AndAlso Not IsDBNull(topDiamValue) Then
                        Dim topDiam = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                        CDbl(topDiamValue),
                        "tbl_DescriptionMonotube", "dbl_TopDiameter")

                        If topDiam.HasValue AndAlso topDiam.Value > 0 Then
                            topDiameter = Math.Round(topDiam.Value * 100, 1)  ' Convert to cm and round
                            foundTopDiameter = True
                            Console.WriteLine($"Converted monotube top diameter: {topDiamValue} mm -> {topDiameter} cm")
                        End If
                    End If
                End If

                ' Check for TipDiameter
                If foundation.SectionProperties.ContainsKey("TipDiameter") Then
                    Dim tipDiamValue = foundation.SectionProperties("TipDiameter")
                    If tipDiamValue IsNot Nothing AndAlso Not IsDBNull(tipDiamValue) Then
                        Dim tipDiam = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                        CDbl(tipDiamValue),
                        "tbl_DescriptionMonotube", "dbl_TipDiameter")

                        If tipDiam.HasValue AndAlso tipDiam.Value > 0 Then
                            tipDiameter = Math.Round(tipDiam.Value * 100, 1)  ' Convert to cm and round
                            foundTipDiameter = True
                            Console.WriteLine($"Converted monotube tip diameter: {tipDiamValue} mm -> {tipDiameter} cm")
                        End If
                    End If
                End If

                ' Check for Gauge (wall thickness)
                If foundation.SectionProperties.ContainsKey("Gauge") Then
                    Dim gaugeValue = foundation.SectionProperties("Gauge")
                    If gaugeValue IsNot Nothing AndAlso Not IsDBNull(gaugeValue) Then
                        Dim gauge = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                        CDbl(gaugeValue),
                        "tbl_DescriptionMonotube", "dbl_Gauge")
                        ' Note: Gauge is important here because it is called inches wall thickness in fhwa database
                        If gauge.HasValue AndAlso gauge.Value > 0 Then
                            ' Convert from gauge to inches using the formula in CA_WD.frm, then inches to cm
                            wallThickness = 0.2391 * (0.8909 ^ CDbl(gaugeValue)) * 2.54
                            ' The thickness is computed from the raw Gauge field, not from the
                            ' converted value, which only decides whether this branch runs. For
                            ' example, gauge 3 gives 0.2391 × 0.8909³ = 0.169 in, or 0.429 cm. Any
                            ' result above 1.5 cm is replaced by 0.70866 cm.
                            If wallThickness > 1.5 Then wallThickness = 0.70866
                            Console.WriteLine($"Converted monotube wall thickness: {gaugeValue} mm -> {wallThickness} cm")
                        End If
                    End If
                End If

            Else
                Console.WriteLine($"Warning: No section properties found for monotube pile {foundation.PileDesignation}")
            End If

            ' Ensure reasonable values
            If topDiameter < tipDiameter Then GeometryHelpers.SwapValues(topDiameter, tipDiameter)
            ' Out-of-range diameters are replaced, not clamped to the bound. Below 15 cm they fall
            ' back to the defaults, and above 60 cm they drop to 50 or 40.
            If topDiameter < 15 Then topDiameter = 35.56    ' Minimum 15 cm diameter
            If topDiameter > 60 Then topDiameter = 50.0    ' Maximum 60 cm diameter
            If tipDiameter < 15 Then tipDiameter = 20.32    ' Minimum 15 cm diameter
            If tipDiameter > 60 Then tipDiameter = 40.0    ' Maximum 60 cm diameter
            ' Any thickness outside 0.2 to 3.0 cm reverts to the 0.376 cm default, including
            ' results of the gauge formula.
            If wallThickness < 0.2 Then wallThickness = 0.376  ' Minimum 2 mm wall thickness
            If wallThickness > 3.0 Then wallThickness = 0.376   ' Maximum 30 mm wall thickness

            ' Determine if this is a tapered pile (different tip and top diameters)
            Dim isTapered As Boolean = (foundTipDiameter AndAlso foundTopDiameter AndAlso Math.Abs(tipDiameter - topDiameter) > 2.0)

            ' Tapered needs both diameters from the data and a difference of more than 2 cm after
            ' the swap and range checks. A tapered pile yields two sections, top then tip, with
            ' the same wall thickness.
            If isTapered Then
                ' Create multiple sections for a tapered monotube
                Console.WriteLine($"Creating tapered monotube pile {foundation.PileDesignation}: Top = {topDiameter * 10} mm, Tip = {tipDiameter * 10} mm, Wall = {wallThickness * 10} mm")

                ' Section 1: Top of pile
                Dim topSection = CreateSingleMonotubeSection(foundation, topDiameter, wallThickness, iConc, $"Monotube-Top-{topDiameter * 10:F0}x{wallThickness * 10:F1}mm")
                If topSection IsNot Nothing Then
                    sections.Add(topSection)
                End If

                ' Section 2: Tip of pile (bottom)
                Dim tipSection = CreateSingleMonotubeSection(foundation, tipDiameter, wallThickness, iConc, $"Monotube-Tip-{tipDiameter * 10:F0}x{wallThickness * 10:F1}mm")
                If tipSection IsNot Nothing Then
                    sections.Add(tipSection)
                End If

                Console.WriteLine($"Created {sections.Count} monotube sections for tapered pile {foundation.PileDesignation}")
            Else
                ' Single uniform section
                Console.WriteLine($"Creating uniform monotube pile {foundation.PileDesignation}: Diameter = {topDiameter * 10} mm, Wall = {wallThickness * 10} mm")

                ' Use the top diameter as the representative diameter for uniform piles
                Dim uniformSection = CreateSingleMonotubeSection(foundation, topDiameter, wallThickness, iConc, $"Monotube-{topDiameter * 10:F0}x{wallThickness * 10:F1}mm")
                If uniformSection IsNot Nothing Then
                    sections.Add(uniformSection)
                End If
            End If

        Catch ex As Exception
            Console.WriteLine($"Error creating monotube sections for {foundation.PileDesignation}: {ex.Message}")
            ' Fallback: create a single default monotube section
            Dim defaultSection = CreateSingleMonotubeSection(foundation, 35.56, 0.70866, iConc, "Monotube-Default-356x7mm")
            If defaultSection IsNot Nothing Then
                sections.Add(defaultSection)
            End If
        End Try

        Return sections
    End Function

    ''' <summary>
    ''' Creates a single monotube pile section segment (hollow steel pipe with concrete fill)
    ''' </summary>
    ''' <param name="foundation">FHWA foundation data</param>
    ''' <param name="diameter">Outer diameter of this segment in cm</param>
    ''' <param name="wallThickness">Wall thickness in cm</param>
    ''' <param name="sectionName">Name for this section segment</param>
    ''' <returns>ConcreteSection object representing monotube segment</returns>
    Private Function CreateSingleMonotubeSection(foundation As FHWAFoundation, diameter As Double, wallThickness As Double, ByRef iConc As Integer, sectionName As String) As ConcreteSection
        ' iConc is passed by reference to SetMonotubeConcreteMaterial for each segment, so a
        ' tapered pile makes two calls with it.
        Try
            ' Create new concrete section (hollow steel pipe with concrete fill)
            Dim section As New ConcreteSection(0)

            ' Create steel beam object with default steel properties
            Dim steelBeam As New SteelBeamXml.SteelBeamSection()
            steelBeam.Fy = ModMain.Steel(0).Fb  ' Default steel yield strength
            ' Unlike the steel pipe path, no 200100 cap is applied to the modulus here, neither to
            ' the default nor to the data value.
            steelBeam.E = ModMain.Steel(0).E    ' Default steel modulus
            steelBeam.Type = 1          ' Pipe section type (for pipes)

            ' Try to get steel properties from FHWA data
            If foundation.SectionProperties IsNot Nothing Then
                ' Convert steel modulus using unit conversion
                If foundation.SectionProperties.ContainsKey("Modulus") Then
                    Dim E = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    CDbl(foundation.SectionProperties("Modulus")),
                    "tbl_DescriptionMonotube", "dbl_Modulus")

                    If E.HasValue AndAlso E.Value > 0 Then
                        steelBeam.E = E.Value
                        Console.WriteLine($"Converted monotube modulus: {foundation.SectionProperties("Modulus")} -> {E.Value} MPa")
                    End If
                End If
            End If

            ' Set name and other basic properties
            steelBeam.Name = sectionName
            steelBeam.tP = wallThickness

            ' Calculate derived section properties for monotube (hollow pipe)
            SteelBeamHelpers.CalculateSteelbeamPipe(steelBeam, diameter, wallThickness)

            ' Create positioned steel beam and add to section
            Dim pbm As New PositionedSteelBeam()
            pbm.SteelSection = steelBeam
            section.SteelBeams = New List(Of PositionedSteelBeam)
            section.SteelBeams.Add(pbm)

            ' Set appropriate section type (monotubes are typically filled with concrete)
            section.Type = 9  ' SteelPipe (filled)

            ' Monotubes are typically concrete-filled
            section.Height = steelBeam.D - 2 * steelBeam.tP  ' Inner diameter for concrete area
            ' Monotube segments are always treated as filled. For example, a 35.56 cm outer
            ' diameter and a 0.376 cm wall leave a 34.808 cm core.
            section.SteelSecHasConc = True


            ' Set default concrete material index (assuming monotubes use high-strength concrete fill)
            section.ConcMatIndex = SetMonotubeConcreteMaterial(iConc)

            ' Set section name
            section.Name = steelBeam.Name

            Console.WriteLine($"Created monotube section: {section.Name} with outer diameter {diameter} cm, wall thickness {wallThickness} cm, concrete filled")
            Return section

        Catch ex As Exception
            Console.WriteLine($"Error creating single monotube section: {ex.Message}")
            Return Nothing
        End Try
    End Function


#End Region

End Module
