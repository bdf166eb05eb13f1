' Turns one exploration record into the soil-layer properties used by the analysis, and fills in
' whatever is still missing. ApplyExplorationPropertiesToSoilFixed converts the measured fields
' first. It then runs ApplyGeotechnicalCorrelations, which calls ApplySPTCorrelationsToSoil.
' SetDefaultSoilProperties runs last, and only when no usable unit weight arrived. Throughout, a
' field is treated as unset when it is at or below the resource value GetDouble(8), so later steps
' fill only what earlier ones left empty. Other routines derive vertical and effective stress,
' analysis and spring settings, and depth-matched SPT/CPT correlations, and can add a default
' boring to a project.
Partial Module SectionPropertyQueries
    ''' <summary>
    ''' Assigns measured values first and correlations afterwards, so a measured value is never
    ''' replaced by a correlated one. tSoil and tProject are passed ByRef so that writes reach the
    ''' caller's variables even if the types are structures.
    ''' </summary>
    Private Sub ApplyExplorationPropertiesToSoilFixed(ByRef tSoil As EarthPressure.SoilLayer2, ByVal explorationProps As ElementRecord, ByRef tProject As CountryLookup.ProjectModel)

        ' ===== CONVERT FROM FHWA UNITS TO DEEPFND UNITS =====
        Dim LineaText As String

        ' Unit weight
        If explorationProps.StressLimit.HasValue Then
            ' The converter returns a nullable result, and HasValue is checked before use because
            ' a missing conversion simply skips this property.
            Dim unitWeight = FieldConverter.ConvertFHWAFieldToDeepFND(explorationProps.StressLimit, "GammaSoil", "pcf")
            If unitWeight.HasValue AndAlso unitWeight.Value > BinaryResources.GetDouble(8) Then
                tSoil.UnitWeightTotal = unitWeight.Value           ' Keep total unit weight
                ' The dry unit weight is derived from the converted total by subtracting the
                ' resource value GetDouble(11), not converted separately.
                tSoil.UnitWeightDry = unitWeight.Value - BinaryResources.GetDouble(11)
                LineaText = $"gt = {explorationProps.StressLimit} pcf --> {unitWeight.Value}"
                Console.WriteLine(LineaText)
            End If
        End If

        ' Friction Angle: keep in degrees
        If explorationProps.MomentLoad.HasValue Then
            ' The angle is copied unconverted into all three friction fields so that peak and
            ' constant-volume angles start equal to the measured one.
            tSoil.FrictionAngle = explorationProps.MomentLoad.Value
            tSoil.FRpeak = tSoil.FrictionAngle
            tSoil.ConstantVolumeFrictionAngle = tSoil.FrictionAngle
        End If

        ' Cohesion/Undrained shear strength: convert based on soil type
        If explorationProps.ShearLoad.HasValue Then
            Dim cohesion = FieldConverter.ConvertFHWAFieldToDeepFND(explorationProps.ShearLoad, "GammaSoil", "psf")
            If cohesion.HasValue AndAlso cohesion.Value > BinaryResources.GetDouble(8) Then
                ' The material class decides whether this value becomes Su or drained cohesion.
                ' The other one of the pair is then written with the neutral value, so later code
                ' uses only one strength parameter.
                If DetermineIfClayeyMaterial(tSoil, explorationProps) Then
                    ' Values above GetDouble(86) are divided by it, and smaller values are kept as
                    ' they are. The two log lines label the input psf or kPa to match.
                    If cohesion.Value > BinaryResources.GetDouble(86) Then
                        tSoil.UndrainedShearStrength = cohesion.Value / BinaryResources.GetDouble(86)
                        LineaText = $"Su = {explorationProps.ShearLoad} psf --> {tSoil.UndrainedShearStrength}"
                        Console.WriteLine(LineaText)
                    Else
                        tSoil.UndrainedShearStrength = cohesion.Value
                        LineaText = $"Su = {explorationProps.ShearLoad} kPa --> {tSoil.UndrainedShearStrength}"
                        Console.WriteLine(LineaText)
                    End If
                    tSoil.IsUndrained = BinaryResources.GetInt(0) <> 0
                    tSoil.IsDrained = BinaryResources.GetInt(1) <> 0
                    tSoil.Cohesion = BinaryResources.GetDouble(8)  ' Neutralize c and calculate only with Su

                    ' This reads MomentLoad again; it was already copied into FrictionAngle above,
                    ' so the log line shows the measured angle. With a positive angle, cohesion
                    ' takes the Su value and IsDrained is reassigned, giving a combined c–phi
                    ' layer.
                    If explorationProps.MomentLoad.HasValue Then
                        If explorationProps.MomentLoad.Value > BinaryResources.GetDouble(8) Then
                            tSoil.Cohesion = tSoil.UndrainedShearStrength
                            tSoil.IsDrained = BinaryResources.GetInt(0) <> 0
                            LineaText = $"c = {tSoil.Cohesion} kPa --> FR = {tSoil.FrictionAngle}°"
                            Console.WriteLine(LineaText)
                        End If
                    End If
                Else  ' Granular material
                    ' For granular material the converted value is stored as cohesion and Su is
                    ' neutralised, which is the mirror image of the clayey branch.
                    tSoil.Cohesion = cohesion.Value
                    tSoil.IsDrained = BinaryResources.GetInt(0) <> 0
                    tSoil.IsUndrained = BinaryResources.GetInt(1) <> 0
                    tSoil.UndrainedShearStrength = BinaryResources.GetDouble(8)  ' Neutralize Su and calculate only with c
                    LineaText = $"C = {explorationProps.ShearLoad} psf --> {cohesion.Value}"
                    Console.WriteLine(LineaText)
                End If
            End If
        End If

        ' Young's Modulus
        If explorationProps.Temperature.HasValue Then
            Dim youngsMod = FieldConverter.ConvertFHWAFieldToDeepFND(explorationProps.Temperature, "GammaSoil", "ksf")
            If youngsMod.HasValue AndAlso youngsMod.Value > BinaryResources.GetDouble(8) Then
                ' The converted modulus is scaled by GetDouble(86) before it is stored, while the
                ' log shows the value before scaling.
                tSoil.ElasticModulus = youngsMod.Value * BinaryResources.GetDouble(86)
                LineaText = $"E = {explorationProps.Temperature} ksf --> {youngsMod.Value}"
                Console.WriteLine(LineaText)
            End If
        End If

        ' SPT values
        If explorationProps.ElementCount.HasValue Then
            ' nSPT and N60 both receive the raw count. Later correlations test nSPT but compute
            ' with N60, so the two must stay in step.
            tSoil.nSPT = explorationProps.ElementCount.Value
            tSoil.N60 = explorationProps.ElementCount.Value
        End If

        ' Additional parameters
        ApplyGeotechnicalCorrelations(tSoil, explorationProps)

        ' Reached when StressLimit was absent, failed to convert, or was not above the threshold.
        ' Defaults then fill the fields still left unset.
        If tSoil.UnitWeightTotal <= BinaryResources.GetDouble(8) Then
            ' Try to set default properties based on more refined methodology
            SetDefaultSoilProperties(tSoil, tProject)
        End If

    End Sub

    ''' <summary>
    ''' Determines if soil is primarily clayey based on available information
    ''' </summary>
    Private Function DetermineIfClayeyMaterial(tSoil As EarthPressure.SoilLayer2, explorationProps As ElementRecord) As Boolean
        ' Check soil description first
        If Not String.IsNullOrEmpty(explorationProps.ElementType) Then
            ' Upper-casing and trimming make prefix tests insensitive to case and to leading
            ' spaces. For example, " clay, silty" becomes "CLAY, SILTY", which matches.
            Dim desc = explorationProps.ElementType.ToUpper().Trim()

            ' Check for clay indicators in description
            If desc.StartsWith("CL") OrElse desc.StartsWith("CH") OrElse
           desc.Contains("CLAY") OrElse desc.StartsWith("C") OrElse
           desc.StartsWith("SC") Then
                Return BinaryResources.GetInt(0) <> 0
            End If

            ' Check for sand/gravel indicators
            If desc.StartsWith("SP") OrElse desc.StartsWith("SW") OrElse
           desc.StartsWith("GP") OrElse desc.StartsWith("GW") Then
                Return BinaryResources.GetInt(1) <> 0
            End If
        End If

        ' Check existing soil classification
        If tSoil.SoilType = BinaryResources.GetInt(0) OrElse
       tSoil.SoilType = BinaryResources.GetInt(3) Then
            Return BinaryResources.GetInt(0) <> 0
        End If

        ' Default based on parameters
        If explorationProps.Width.HasValue AndAlso explorationProps.Width.Value > BinaryResources.GetDouble(15) Then
            Return BinaryResources.GetInt(0) <> 0
        End If

        ' Check source formation for clay indicators
        If Not String.IsNullOrEmpty(explorationProps.ElementStatus) Then
            ' The formation text is lower-cased before substring matching, so "Glacial TILL"
            ' matches "till".
            Dim formation = explorationProps.ElementStatus.ToLower()
            If formation.Contains("clay") OrElse formation.Contains("shale") OrElse
           formation.Contains("till") OrElse formation.Contains("alluvium") OrElse
           formation.Contains("residual") Then
                Return BinaryResources.GetInt(0) <> 0
            End If
        End If

        ' Default to granular material
        Return BinaryResources.GetInt(1) <> 0
    End Function

    ''' <summary>
    ''' Applies additional geotechnical correlations
    ''' </summary>
    Private Sub ApplyGeotechnicalCorrelations(ByRef tSoil As EarthPressure.SoilLayer2, explorationProps As ElementRecord)
        Dim LineaText As String

        Try

            ' Apply SPT-based correlations
            If explorationProps.ElementCount.HasValue Then
                ' SPT correlations run only when the blow count exceeds GetInt(1), so very low or
                ' missing counts leave tSoil untouched here.
                If explorationProps.ElementCount.Value > BinaryResources.GetInt(1) Then
                    ApplySPTCorrelationsToSoil(tSoil, explorationProps.ElementCount.Value)
                End If
            End If

            ' For SoilType GetInt(0) this overwrites the drainage flags set by the caller. It runs
            ' before the checks below that read those flags.
            If tSoil.SoilType = BinaryResources.GetInt(0) Then
                tSoil.IsDrained = BinaryResources.GetInt(1) <> 0
                tSoil.IsUndrained = BinaryResources.GetInt(0) <> 0
            End If

            ' Additional correlations for undrained materials
            If tSoil.IsUndrained AndAlso tSoil.UndrainedShearStrength <= BinaryResources.GetDouble(8) Then
                If explorationProps.ElementCount.HasValue Then
                    ' Su is the larger of GetInt(21) and N × GetInt(17). The arithmetic is done in
                    ' Integer and widened to Double only on assignment.
                    tSoil.UndrainedShearStrength = Math.Max(BinaryResources.GetInt(21), explorationProps.ElementCount.Value * BinaryResources.GetInt(17))
                    LineaText = $"Su from SPT = {tSoil.UndrainedShearStrength} kPa (from N={explorationProps.ElementCount.Value})"
                    Console.WriteLine(LineaText)
                End If
            End If

            ' Additional correlations for drained materials
            If tSoil.IsDrained AndAlso tSoil.FrictionAngle <= BinaryResources.GetDouble(8) Then
                If explorationProps.ElementCount.HasValue Then
                    If tSoil.SoilType = 0 OrElse
               tSoil.SoilType = BinaryResources.GetInt(2) Then
                        ' The outer Max/Min pair bounds the log-based angle below by
                        ' GetDouble(367) and above by GetDouble(309). The inner Max keeps the
                        ' Log10 argument at least GetInt(0).
                        tSoil.FrictionAngle = Math.Max(BinaryResources.GetDouble(367), Math.Min(BinaryResources.GetDouble(309), BinaryResources.GetDouble(367) + BinaryResources.GetDouble(96) * Math.Log10(Math.Max(BinaryResources.GetInt(0), explorationProps.ElementCount.Value))))
                        tSoil.FRpeak = tSoil.FrictionAngle
                        tSoil.ConstantVolumeFrictionAngle = tSoil.FrictionAngle
                        LineaText = $"FR from SPT = {tSoil.FrictionAngle}° (from N={explorationProps.ElementCount.Value})"
                        Console.WriteLine(LineaText)
                    End If
                End If
            End If
        Catch calculationEx As Exception
            LineaText = $"Warning: Could not apply geotechnical correlations: {calculationEx.Message}"
            Console.WriteLine(LineaText)
        End Try
    End Sub

    ''' <summary>
    ''' Applies SPT-based correlations to soil properties
    ''' </summary>
    Private Sub ApplySPTCorrelationsToSoil(ByRef tSoil As EarthPressure.SoilLayer2, sptValue As Integer)
        Dim LineaText As String
        Try
            Select Case tSoil.SoilType

                Case 0, 3
                    ' Correlation for cohesionless soils
                    If tSoil.FrictionAngle <= BinaryResources.GetDouble(8) Then
                        ' Uses the same bounded log correlation as ApplyGeotechnicalCorrelations,
                        ' and only when no angle has been set yet.
                        tSoil.FrictionAngle = Math.Max(BinaryResources.GetDouble(367), Math.Min(BinaryResources.GetDouble(309), BinaryResources.GetDouble(367) + BinaryResources.GetDouble(96) * Math.Log10(Math.Max(BinaryResources.GetInt(0), sptValue))))
                        tSoil.FRpeak = tSoil.FrictionAngle
                        tSoil.ConstantVolumeFrictionAngle = tSoil.FrictionAngle
                    End If

                    ' Additional correlation for Young's modulus based on SPT
                    Dim youngsModulus = Math.Sqrt(sptValue / BinaryResources.GetDouble(97)) * BinaryResources.GetDouble(88)
                    youngsModulus = Math.Max(BinaryResources.GetDouble(8), Math.Min(BinaryResources.GetDouble(88), youngsModulus))
                    ' Adjust friction angle based on Young's modulus
                    If youngsModulus < BinaryResources.GetDouble(316) Then
                        tSoil.FrictionAngle = Math.Max(tSoil.FrictionAngle - BinaryResources.GetDouble(60), BinaryResources.GetDouble(367))
                    ElseIf youngsModulus > BinaryResources.GetDouble(712) Then  ' Dense sand
                        tSoil.FrictionAngle = Math.Min(tSoil.FrictionAngle + BinaryResources.GetDouble(60), BinaryResources.GetDouble(309))
                    End If

                Case 1
                    ' Su is filled from N only when none was given, using the same Integer formula
                    ' as ApplyGeotechnicalCorrelations.
                    If tSoil.UndrainedShearStrength <= BinaryResources.GetDouble(8) Then
                        tSoil.UndrainedShearStrength = Math.Max(BinaryResources.GetInt(21), sptValue * BinaryResources.GetInt(17))
                    End If

                    ' Soft soils
                    If tSoil.UndrainedShearStrength < BinaryResources.GetDouble(288) Then
                        tSoil.IsUndrained = BinaryResources.GetInt(0) <> 0
                    ElseIf tSoil.UndrainedShearStrength > BinaryResources.GetDouble(137) AndAlso tSoil.FrictionAngle > BinaryResources.GetDouble(8) Then  'Hard soil
                        tSoil.IsDrained = BinaryResources.GetInt(0) <> 0
                    End If

                Case 2
                    ' Correlation for cohesive soils
                    If tSoil.UndrainedShearStrength <= BinaryResources.GetDouble(8) AndAlso tSoil.Cohesion <= BinaryResources.GetDouble(8) Then
                        tSoil.Cohesion = Math.Max(BinaryResources.GetInt(16), sptValue * BinaryResources.GetInt(3))
                    End If

                    ' Local correlation for friction angle of interlayered stiff fine-grained soils
                    If tSoil.FrictionAngle <= BinaryResources.GetDouble(8) Then
                        ' This log correlation uses its own base, slope and bounds, and fills the
                        ' angle only when it is still unset.
                        tSoil.FrictionAngle = Math.Max(BinaryResources.GetDouble(288), Math.Min(BinaryResources.GetDouble(316), BinaryResources.GetDouble(288) + BinaryResources.GetDouble(93) * Math.Log10(Math.Max(BinaryResources.GetInt(0), sptValue))))
                    End If
            End Select
        Catch calculationEx As Exception
            LineaText = $"Warning: Could not apply SPT correlations: {calculationEx.Message}"
            Console.WriteLine(LineaText)
        End Try
    End Sub

    ''' <summary>
    ''' Improved unit weight conversion function
    ''' </summary>
    Private Function ConvertUnitWeight(unitWeight As Double, fromUnit As Integer, toUnit As Integer) As Double
        ' Handle unit system conversions properly
        Select Case fromUnit
            Case BinaryResources.GetInt(0)
                Select Case toUnit
                    Case BinaryResources.GetInt(0)
                        Return unitWeight
                    Case BinaryResources.GetInt(3)
                        Return unitWeight * BinaryResources.GetDouble(3320)
                End Select
            Case BinaryResources.GetInt(3)
                Select Case toUnit
                    Case BinaryResources.GetInt(0)
                        Return unitWeight * BinaryResources.GetDouble(3321)
                    Case BinaryResources.GetInt(3)
                        Return unitWeight * BinaryResources.GetDouble(1635)
                End Select
        End Select

        ' Default: assume same units
        Return unitWeight
    End Function

    ''' <summary>
    ''' Sets reasonable default soil properties based on soil type and available data
    ''' </summary>
    Private Sub SetDefaultSoilProperties(ByRef tSoil As EarthPressure.SoilLayer2, ByRef tProject As CountryLookup.ProjectModel)
        ' Set defaults based on soil type
        Select Case tSoil.SoilType
            Case 1
                ' Fine grained soils
                If tSoil.FrictionAngle = BinaryResources.GetDouble(8) Then tSoil.FrictionAngle = BinaryResources.GetDouble(288)  ' Typical fine grained FR
                ' Cohesion switches between two defaults depending on whether the unit weight
                ' scaled by GetDouble(16) exceeds GetDouble(487). Su below uses the same
                ' comparison with the factor GetDouble(155).
                If tSoil.Cohesion = BinaryResources.GetDouble(8) Then tSoil.Cohesion = If(tSoil.UnitWeightTotal * BinaryResources.GetDouble(16) > BinaryResources.GetDouble(487), BinaryResources.GetInt(3), BinaryResources.GetInt(1))  ' Cohesion based on unit weight
                If tSoil.UndrainedShearStrength = BinaryResources.GetDouble(8) Then tSoil.UndrainedShearStrength = If(tSoil.UnitWeightTotal * BinaryResources.GetDouble(155) > BinaryResources.GetDouble(487), BinaryResources.GetInt(45), BinaryResources.GetInt(54))   ' Su based on unit weight
                If tSoil.ElasticModulus = BinaryResources.GetDouble(8) Then tSoil.ElasticModulus = If(tProject.GeneralInfo.UnitSystem = BinaryResources.GetInt(0), BinaryResources.GetInt(899), BinaryResources.GetInt(5050))  ' Typical Young's Modulus
                tSoil.PYmodel = BinaryResources.GetInt(17)
                tSoil.IsUndrained = BinaryResources.GetInt(0) <> 0
                tSoil.e50 = BinaryResources.GetDouble(456)  ' Typical value from Matlock correlation
                tSoil.ModulusExponent = BinaryResources.GetDouble(155)
            Case 0
                ' Coarse grained soils
                If tSoil.FrictionAngle = BinaryResources.GetDouble(8) Then tSoil.FrictionAngle = BinaryResources.GetDouble(135)  ' Typical coarse grained FR
                If tSoil.Cohesion = BinaryResources.GetDouble(8) Then tSoil.Cohesion = BinaryResources.GetDouble(8)  ' Usually neglect cohesion of coarse grained soils
                If tSoil.ElasticModulus = BinaryResources.GetDouble(8) Then tSoil.ElasticModulus = If(tProject.GeneralInfo.UnitSystem = BinaryResources.GetInt(0), BinaryResources.GetInt(831), BinaryResources.GetInt(3266))  ' Typical Young's Modulus
                tSoil.PYmodel = BinaryResources.GetInt(0)
                tSoil.IsDrained = BinaryResources.GetInt(0) <> 0
                tSoil.ModulusExponent = BinaryResources.GetDouble(17)
                tSoil.kReese = BinaryResources.GetDouble(236)
            Case 2
                ' Weathered fractured rock
                If tSoil.FrictionAngle = BinaryResources.GetDouble(8) Then tSoil.FrictionAngle = BinaryResources.GetDouble(1048)  ' Typical angle values (assuming highly weathered/fractured, so less than intact FR)
                tSoil.Cohesion = BinaryResources.GetDouble(8)
                If tSoil.ElasticModulus = BinaryResources.GetDouble(8) Then tSoil.ElasticModulus = If(tProject.GeneralInfo.UnitSystem = BinaryResources.GetInt(0), BinaryResources.GetInt(351), BinaryResources.GetInt(5051))  ' Typical Young's Modulus
                tSoil.PYmodel = BinaryResources.GetInt(3)
                tSoil.ModulusExponent = BinaryResources.GetDouble(2)
                tSoil.kReese = BinaryResources.GetDouble(1673)
            Case 3
                If tSoil.FrictionAngle = BinaryResources.GetDouble(8) Then tSoil.FrictionAngle = BinaryResources.GetDouble(115)
                If tSoil.Cohesion = BinaryResources.GetDouble(8) Then tSoil.Cohesion = BinaryResources.GetDouble(8)
                If tSoil.ElasticModulus = BinaryResources.GetDouble(8) Then tSoil.ElasticModulus = If(tProject.GeneralInfo.UnitSystem = BinaryResources.GetInt(0), BinaryResources.GetInt(340), BinaryResources.GetInt(5052))
                tSoil.PYmodel = BinaryResources.GetInt(0)
                tSoil.IsDrained = BinaryResources.GetInt(0) <> 0
                tSoil.ModulusExponent = BinaryResources.GetDouble(17)
                tSoil.kReese = BinaryResources.GetDouble(3270)
            Case 5
                ' Intact rock
                If tSoil.FrictionAngle = BinaryResources.GetDouble(8) Then tSoil.FrictionAngle = BinaryResources.GetDouble(309)  ' Typical mudstone angle values
                If tSoil.Cohesion = BinaryResources.GetDouble(8) Then tSoil.Cohesion = If(tProject.GeneralInfo.UnitSystem = BinaryResources.GetInt(0), BinaryResources.GetInt(861), BinaryResources.GetInt(2256))  ' Typical Cohesion values
                If tSoil.ElasticModulus = BinaryResources.GetDouble(8) Then tSoil.ElasticModulus = If(tProject.GeneralInfo.UnitSystem = BinaryResources.GetInt(0), BinaryResources.GetInt(5054), BinaryResources.GetInt(5053))  ' Typical mudstone Young's Modulus
                tSoil.PYmodel = BinaryResources.GetInt(16)
                ' This must follow the cohesion default above, because RockQu is derived from the
                ' cohesion just chosen, scaled by GetDouble(11).
                If tSoil.RockQu = BinaryResources.GetDouble(8) Then tSoil.RockQu = tSoil.Cohesion * BinaryResources.GetDouble(11)
        End Select

        ' Set other typical parameters
        If tSoil.PoissonRatio = BinaryResources.GetDouble(8) Then tSoil.PoissonRatio = BinaryResources.GetDouble(5)  ' Typical Poisson's ratio
        If tSoil.Pref = BinaryResources.GetDouble(8) Then tSoil.Pref = If(tProject.GeneralInfo.UnitSystem = BinaryResources.GetInt(0), BinaryResources.GetInt(3), BinaryResources.GetInt(45))

        ' Add survey values (Jaky, Ralnelor)
        tSoil.KoNormallyConsolidated = BinaryResources.GetDouble(9) - Math.Sin(tSoil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        ' NormalisedOcr, OCR, EurRatio and nHammer are overwritten here whatever they held before.
        tSoil.NormalisedOcr = BinaryResources.GetDouble(155)
        tSoil.OCR = BinaryResources.GetDouble(9)
        tSoil.EurRatio = BinaryResources.GetDouble(43)
        tSoil.nHammer = BinaryResources.GetDouble(89)
    End Sub

    ''' <summary>
    ''' Stores vertical and effective stress on tSoil. ApplySPTCPTCorrelations later divides SVtot
    ''' by the unit weight to recover the depth used here.
    ''' </summary>
    Private Sub CalculateStressDependentPropertiesFixed(ByRef tSoil As EarthPressure.SoilLayer2, ByVal explorationProps As FhwaProperties, elevation As Double)
        Dim LineaText As String
        ' ===== CALCULATE STRESS-DEPENDENT PROPERTIES (SOIL-SPECIFIC) =====

        Dim waterTableDepth As Double = BinaryResources.GetDouble(60)  ' Default water table depth
        ' A ReadingValue at or below the threshold keeps the default depth GetDouble(60).
        If explorationProps.ReadingValue > BinaryResources.GetDouble(8) Then
            Dim convertedWT = FieldConverter.ConvertFHWAFieldToDeepFND(explorationProps.ReadingValue, "SigmavPrime", "ft")

            If convertedWT.HasValue Then
                ' The converted value is divided by GetDouble(11). The fallback below divides the
                ' raw value by GetDouble(86) and then by GetDouble(11), and its log multiplies
                ' back by GetDouble(11).
                waterTableDepth = convertedWT.Value / BinaryResources.GetDouble(11)
                LineaText = $"WT = {explorationProps.ReadingValue} ft --> {convertedWT.Value}"
                Console.WriteLine(LineaText)
            Else
                ' Fallback: try direct conversion
                waterTableDepth = explorationProps.ReadingValue / BinaryResources.GetDouble(86) / BinaryResources.GetDouble(11)
                LineaText = $"WT = {explorationProps.ReadingValue} m --> {waterTableDepth * BinaryResources.GetDouble(11)}"
                Console.WriteLine(LineaText)
            End If
        End If

        ' Calculate effective stress using soil-specific unit weight
        Dim verticalStress_kPa As Double
        Dim effectiveStress_kPa As Double

        ' Total stress is the layer unit weight times the water-table depth. It depends on
        ' UnitWeightTotal, so this must run after unit weights are set.
        verticalStress_kPa = tSoil.UnitWeightTotal * waterTableDepth
        ' The pore-pressure term is GetDouble(85) times the part of waterTableDepth above
        ' elevation. The inner Max keeps that part from going negative when elevation exceeds the
        ' depth.
        effectiveStress_kPa = verticalStress_kPa - BinaryResources.GetDouble(85) * Math.Max(BinaryResources.GetDouble(8), waterTableDepth - elevation)

        tSoil.SVtot = verticalStress_kPa
        tSoil.SVeff = effectiveStress_kPa
    End Sub


    ''' <summary>
    ''' Sets drainage, spring and model indices per SoilType. Most cases overwrite PoissonRatio
    ''' without a guard; case 2 is the exception.
    ''' </summary>
    Private Sub SetAnalysisParameters(ByRef tSoil As EarthPressure.SoilLayer2)
        ' Set default drainage conditions
        tSoil.IsDrained = BinaryResources.GetInt(0) <> 0
        ' kReese is assigned before the Select, so the case defaults below that test kReese apply
        ' only when GetDouble(1673) itself is at or below GetDouble(8).
        tSoil.kReese = BinaryResources.GetDouble(1673)
        If tSoil.e50 <= BinaryResources.GetDouble(8) Then tSoil.e50 = BinaryResources.GetDouble(456) ' Default for clays (average between soft and stiff)

        ' Set drainage and model parameters
        Select Case tSoil.SoilType

            Case 1
                tSoil.Model = BinaryResources.GetInt(0)
                tSoil.SpringType = BinaryResources.GetInt(2)
                tSoil.FemModelIndex = BinaryResources.GetInt(1)
                tSoil.IsUndrained = BinaryResources.GetInt(0) <> 0
                tSoil.PoissonRatio = BinaryResources.GetDouble(22)
            Case 3, 4
                If tSoil.kReese <= BinaryResources.GetDouble(8) Then tSoil.kReese = BinaryResources.GetDouble(949)
                tSoil.Model = BinaryResources.GetInt(0)
                tSoil.SpringType = BinaryResources.GetInt(1)
                tSoil.IsDrained = BinaryResources.GetInt(0) <> 0
                tSoil.PoissonRatio = BinaryResources.GetDouble(5)

            Case 0
                tSoil.Model = BinaryResources.GetInt(0)
                tSoil.SpringType = BinaryResources.GetInt(1)
                tSoil.IsDrained = BinaryResources.GetInt(0) <> 0
                If tSoil.kReese <= BinaryResources.GetDouble(8) Then tSoil.kReese = BinaryResources.GetDouble(3322)
                tSoil.PoissonRatio = BinaryResources.GetDouble(103)

            Case 2
                tSoil.Model = BinaryResources.GetInt(0)
                tSoil.SpringType = BinaryResources.GetInt(0)
                If tSoil.kReese <= BinaryResources.GetDouble(8) Then tSoil.kReese = BinaryResources.GetDouble(1843)
                tSoil.PoissonRatio = BinaryResources.GetDouble(103)

            Case 5
                tSoil.Model = BinaryResources.GetInt(1)
                tSoil.SpringType = BinaryResources.GetInt(1)
                If tSoil.kReese <= BinaryResources.GetDouble(8) Then tSoil.kReese = BinaryResources.GetDouble(3323)
                tSoil.PoissonRatio = BinaryResources.GetDouble(286)
        End Select

        ' The horizontal shear stiffness depends only on whether SoilType equals GetInt(0). The Z
        ' value is always the X value scaled by GetDouble(5).
        tSoil.ShearStiffnessX = If(tSoil.SoilType = BinaryResources.GetInt(0),
                  BinaryResources.GetDouble(455), BinaryResources.GetDouble(480))
        tSoil.ShearStiffnessZ = tSoil.ShearStiffnessX * BinaryResources.GetDouble(5)
    End Sub

    ''' <summary>
    ''' Matches the layer to the first SPT test and the first CPT layer whose depth lies within
    ''' GetDouble(60) of the layer depth, and runs the correlation for each match. It needs SVtot
    ''' and UnitWeightTotal from earlier steps.
    ''' </summary>
    Private Sub ApplySPTCPTCorrelations(ByRef tSoil As EarthPressure.SoilLayer2, boringIntX As FhwaProject)
        ' Apply SPT or CPT correlation depending on depth
        For Each m In boringIntX.SoilTests
            ' When SVtot came from CalculateStressDependentPropertiesFixed, this ratio equals the
            ' water-table depth used there. Exit For below keeps only the first test within
            ' tolerance.
            If Math.Abs(m.Depth - tSoil.SVtot / tSoil.UnitWeightTotal) < BinaryResources.GetDouble(60) Then
                tSoil.nSPT = m.PieceCount
                tSoil.N60 = m.PieceCount
                tSoil.RQD = m.Rqd

                ApplySPTCorrelations(tSoil)
                Exit For
            End If
        Next

        ' Apply CPT correlations
        For Each m In boringIntX.SoilLayers
            If Math.Abs(m.Depth - tSoil.SVtot / tSoil.UnitWeightTotal) < BinaryResources.GetDouble(60) Then
                If m.LiquidLimit.HasValue Then
                    tSoil.qS = m.LiquidLimit.Value
                End If
                ' qC takes SpecificGravity.Value and qS takes LiquidLimit; the correlation below
                ' reads only qC.
                tSoil.qC = m.SpecificGravity.Value
                ApplyCPTCorrelations(tSoil)
                Exit For
            End If
        Next
    End Sub

    Private Sub ApplySPTCorrelations(ByRef tSoil As EarthPressure.SoilLayer2)
        ' Exits when no SPT count is stored. The formulas below then use N60, which
        ' ApplySPTCPTCorrelations sets equal to nSPT.
        If tSoil.nSPT <= BinaryResources.GetDouble(8) Then Return

        Select Case tSoil.SoilType
            Case 0  ' Sand
                ' Enhanced correlation for effective stress
                If tSoil.SVeff > BinaryResources.GetDouble(8) Then
                    ' N60 is normalised by the square root of GetDouble(88) over SVeff. The guard
                    ' above keeps SVeff above GetDouble(8) before it is used as a divisor.
                    Dim NF As Double = tSoil.N60 * Math.Sqrt(BinaryResources.GetDouble(88) / tSoil.SVeff)
                    tSoil.FrictionAngle = BinaryResources.GetDouble(367) + BinaryResources.GetDouble(96) * Math.Log10(NF)
                    tSoil.FrictionAngle = Math.Max(BinaryResources.GetDouble(367), Math.Min(BinaryResources.GetDouble(309), tSoil.FrictionAngle))
                End If

            Case 1  ' Clay
                tSoil.UndrainedShearStrength = tSoil.N60 * BinaryResources.GetDouble(92) ' Approximate correlation for clays
                ' Su is clamped between GetDouble(85) and GetDouble(476). The case 2 values below
                ' are not clamped.
                tSoil.UndrainedShearStrength = Math.Max(BinaryResources.GetDouble(85), Math.Min(BinaryResources.GetDouble(476), tSoil.UndrainedShearStrength))

            Case 2
                ' Math.Max keeps the Log10 argument at least GetDouble(9).
                tSoil.FrictionAngle = BinaryResources.GetDouble(288) + BinaryResources.GetDouble(85) * Math.Log10(Math.Max(BinaryResources.GetDouble(9), tSoil.N60))

                tSoil.UndrainedShearStrength = tSoil.N60 * BinaryResources.GetDouble(15) ' Approximate correlation for other materials
        End Select
    End Sub

    Private Sub ApplyCPTCorrelations(ByRef tSoil As EarthPressure.SoilLayer2)
        ' Exits when no cone resistance is stored, so a missing CPT match leaves tSoil unchanged.
        If tSoil.qC <= BinaryResources.GetDouble(8) Then Return

        Select Case tSoil.SoilType
            Case 0  ' Sand
                ' Enhanced correlation for effective stress
                If tSoil.SVeff > BinaryResources.GetDouble(8) Then
                    ' qC is divided by SVeff and then scaled by the same stress-normalising square
                    ' root used for SPT in sand.
                    Dim NF As Double = tSoil.qC / tSoil.SVeff * Math.Sqrt(BinaryResources.GetDouble(88) / tSoil.SVeff)
                    tSoil.FrictionAngle = BinaryResources.GetDouble(116) * Math.Log10(NF) + BinaryResources.GetDouble(97)
                    tSoil.FrictionAngle = Math.Max(BinaryResources.GetDouble(367), Math.Min(BinaryResources.GetDouble(309), tSoil.FrictionAngle))
                End If

            Case BinaryResources.GetInt(0)  ' Clay
                ' Su is qC divided by GetDouble(96), clamped to the same bounds as the SPT clay
                ' correlation.
                tSoil.UndrainedShearStrength = tSoil.qC / BinaryResources.GetDouble(96)
                tSoil.UndrainedShearStrength = Math.Max(BinaryResources.GetDouble(85), Math.Min(BinaryResources.GetDouble(476), tSoil.UndrainedShearStrength))
            Case Else
                ' no process
        End Select
    End Sub

    ''' <summary>
    ''' Builds one boring at X and Y GetDouble(8) and at the given elevation, fills its first layer,
    ''' and appends it to tProject.Borings.
    ''' </summary>
    Private Sub CreateDefaultBoring(ByRef tProject As CountryLookup.ProjectModel, originalElevation As Double)
        Dim newBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

        newBoring.Name = "Default Boring"
        newBoring.X = BinaryResources.GetDouble(8)
        newBoring.Y = BinaryResources.GetDouble(8)
        newBoring.Z = originalElevation

        ' Set stratigraphy from layer data
        If tProject.Sleeves.Count <= BinaryResources.GetInt(0) AndAlso tProject.Sleeves.Count > BinaryResources.GetInt(1) Then
            Dim BoringLayer As New BoringHelpers.SoilLayer
            BoringLayer.EL = originalElevation - BinaryResources.GetDouble(85)
            BoringLayer.SoilTypeIndex = BinaryResources.GetInt(0)
            BoringLayer.OCR = BinaryResources.GetDouble(9)
            BoringLayer.Ko = BinaryResources.GetDouble(17)

            newBoring.Layers.Add(BoringLayer)
        End If

        ' Set single layer info
        newBoring.Layers(BinaryResources.GetInt(0)).SoilTypeIndex = BinaryResources.GetInt(0)
        newBoring.Layers(BinaryResources.GetInt(0)).EL = originalElevation
        newBoring.Layers(BinaryResources.GetInt(0)).SoilTypeIndex = BinaryResources.GetInt(0)
        newBoring.Layers(BinaryResources.GetInt(0)).OCR = BinaryResources.GetDouble(9)
        newBoring.Layers(BinaryResources.GetInt(0)).Ko = BinaryResources.GetDouble(17)

        ' The boring is appended, so existing borings in the project keep their positions.
        tProject.Borings.Add(newBoring)

    End Sub

End Module
