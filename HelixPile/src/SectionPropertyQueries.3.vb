Imports DeepEx2.SharedProcedures
Imports DeepEx2.ConversionOptions
Imports DeepEx2.DeepExJsonLoader
Imports DeepEx2.DeepExJson
Imports DeepEx2.ResultsDeepEx
Imports DeepEx2.Conversion
Imports dxfImport.clsDXF
Imports dxfImport.clsDXFFunctions

Partial Friend Module SectionPropertyQueries


    ' *****************************************************************************************
    ' * Exploration Integration Functions
    ' * Convert multi-dataset exploration to DeepFoundation soil system
    ' *****************************************************************************************

    ''' <summary>
    ''' Creates a soil type from exploration layer using correlations
    ''' </summary>
    Private Function CreateSoilFromExplorationLayerFixed(layer As ElementRecord,
                                                globalCorrelations As FhwaProject,
                                                waterTableDepth As Double,
                                                ByRef project As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2
        ' newSoil is created before the Try so the Catch at the end can still read its Name for
        ' logging. Any exception in the build sequence returns CreateDefaultSoil(project) in place
        ' of a partly built layer.
        Dim newSoil As New EarthPressure.SoilLayer2(False)
        Try

            ' The key is set first so that every later debug line and the Catch handler can
            ' identify which exploration layer produced the soil.
            newSoil.Name = CreateSoilKeyFromExplorationLayer(layer)

            newSoil.Description = layer.ElementStatus
            If (newSoil.Description.StartsWith(Chr(112) & Chr(115) & Chr(116) & Chr(40))) Then
                newSoil.Name = newSoil.Name

            End If

            ' Try description-based creation first
            Dim bUseDescriptionBased As Boolean = False
            ' Declared outside the inner Try so the undrained-strength check after
            ' ApplyExplorationPropertiesToSoilFixed can still read it. It stays Nothing when the
            ' description is empty or the factory call throws.
            Dim descriptionBasedSoil As EarthPressure.SoilLayer2 = Nothing

            ' The description path runs only for non-empty ElementStatus text. Otherwise
            ' bUseDescriptionBased stays False and the USCS mapping below sets the type.
            If Not String.IsNullOrEmpty(layer.ElementStatus) Then
                Try
                    ' Get FHWA unit weight with conversion

                    Dim fhwaUnitWeight As Double = 120 / 1000
                    ' The unit weight passed to the factory stays 0.12 unless ElementLength
                    ' exceeds 10. In that case the pcf to kN/m3 conversion is divided by 9.80665,
                    ' so a converted 18.85 is passed on as about 1.92.
                    If layer.ElementLength > 10 Then
                        Dim convertedMoisture = SectionPropertyQueries.FieldConverter.ConvertFHWAFieldToDeepFND(layer.ElementLength,
                                 "pcf", "kN/m3")
                        If convertedMoisture.HasValue Then
                            fhwaUnitWeight = convertedMoisture.Value / 9.80665
                        End If
                    End If


                    ' Get FHWA soil type
                    Dim fhwaSoilType = -1
                    ' fhwaSoilType stays -1 when ElementType is Nothing or empty. Otherwise the
                    ' code is turned into a primary description, and that description into a soil
                    ' type number.
                    If layer.ElementType IsNot Nothing Then
                        If layer.ElementType <> "" Then
                            fhwaSoilType = EarthPressure.SoilLayer2.ConvertPrimaryDescriptionToSoilType(EarthPressure.SoilLayer2.GetSoilDescriptionPrimaryFromCode(layer.ElementType))

                        End If
                    End If

                    ' Create soil from description with FHWA data
                    descriptionBasedSoil = SoilDescriptionModule.SoilFactory.CreateSoilFromDatasetDescription(
                    layer.ElementStatus, fhwaUnitWeight, waterTableDepth, fhwaSoilType)

                    ' Properties are copied one by one, so newSoil keeps its own Name and
                    ' Description. The flag is set only after every copy succeeds, so an exception
                    ' partway leaves it False and the USCS fallback still runs.
                    If descriptionBasedSoil IsNot Nothing Then
                        ' Use description-based properties as foundation
                        newSoil.SoilType = descriptionBasedSoil.SoilType
                        newSoil.ColorCode = descriptionBasedSoil.ColorCode
                        newSoil.FrictionAngle = descriptionBasedSoil.FrictionAngle
                        newSoil.Cohesion = descriptionBasedSoil.Cohesion
                        newSoil.UndrainedShearStrength = descriptionBasedSoil.UndrainedShearStrength
                        newSoil.UnitWeightTotal = descriptionBasedSoil.UnitWeightTotal
                        newSoil.UnitWeightDry = descriptionBasedSoil.UnitWeightDry
                        newSoil.ElasticModulus = descriptionBasedSoil.ElasticModulus
                        newSoil.PYmodel = descriptionBasedSoil.PYmodel
                        newSoil.IsUndrained = descriptionBasedSoil.IsUndrained
                        newSoil.IsDrained = descriptionBasedSoil.IsDrained
                        newSoil.ModulusExponent = descriptionBasedSoil.ModulusExponent
                        newSoil.Pref = descriptionBasedSoil.Pref
                        newSoil.FRpeak = descriptionBasedSoil.FRpeak
                        newSoil.ConstantVolumeFrictionAngle = descriptionBasedSoil.ConstantVolumeFrictionAngle
                        newSoil.NormalisedOcr = descriptionBasedSoil.NormalisedOcr
                        newSoil.kReese = descriptionBasedSoil.kReese
                        newSoil.e50 = descriptionBasedSoil.e50
                        newSoil.OCR = descriptionBasedSoil.OCR
                        newSoil.KoNormallyConsolidated = newSoil.KoNormallyConsolidated

                        bUseDescriptionBased = True

                        Debug.WriteLine($"Created description-based soil from: {layer.ElementStatus} " &
                           $"(Name: {newSoil.Name}, Type: {newSoil.SoilType})")
                    End If

                Catch ex As Exception
                    ' The error is only logged. descriptionBasedSoil may already be assigned here
                    ' if a copy threw, and the later undrained-strength check then still uses it.
                    Debug.WriteLine($"Error creating soil from description '{layer.ElementStatus}': {ex.Message}")
                End Try
            End If

            ' Fallback to USCS code-based creation
            If bUseDescriptionBased = False Then
                ' ElementGrade goes in as the primary code, which MapUSCSCodeToSoilType tries
                ' before the USCS code in ElementType.
                MapUSCSCodeToSoilType(newSoil, layer.ElementType, layer.ElementGrade)
                Debug.WriteLine($"Created USCS code-based soil: {newSoil.Name} (Type: {newSoil.SoilType})")
            End If

            ' Apply exploration properties (merge with existing)
            ApplyExplorationPropertiesToSoilFixed(newSoil, layer, project)

            ' Recalculate stress properties with correct unit weight
            Dim curDepth = DeepExMathFunctions.GetMean(layer.DepthTop, layer.DepthBottom)
            If newSoil.Name.ToLower.StartsWith("s1_") Then
                newSoil.Name = newSoil.Name
            End If
            ' This runs after exploration properties are merged. It applies only when the
            ' description soil type is 0 and the merged Su is below ten times the description Su.
            ' Example: description Su 5 and merged Su 30 (below 50) gives Su 5, while a merged Su
            ' of 60 is kept.
            If (descriptionBasedSoil IsNot Nothing) Then
                If (descriptionBasedSoil.SoilType = 0 And newSoil.UndrainedShearStrength < descriptionBasedSoil.UndrainedShearStrength * 10) Then
                    newSoil.UndrainedShearStrength = descriptionBasedSoil.UndrainedShearStrength
                End If
            End If
            ' curDepth is the mean of DepthTop and DepthBottom, so a layer from 2 to 6 passes 4 as
            ' the third argument.
            CalculateStressDependentPropertiesFromExplorationFixed(newSoil, layer, curDepth)

            SetAnalysisParameters(newSoil)

            ' Correlations are applied before the unit weight check, so any unit weight they leave
            ' at 1.0 or less is still replaced by a default.
            ApplySPTCPTCorrelations(newSoil, globalCorrelations)

            ' Ensure valid unit weight
            EnsureValidUnitWeight(newSoil)

            ' Color is taken from the final SoilType, after every step that can change it.
            newSoil.Color = GetSoilTypeColor(newSoil.SoilType)


            Return newSoil


        Catch ex As Exception
            Debug.WriteLine($"Error creating soil from layer {newSoil.Name}: {ex.Message}")
            Return CreateDefaultSoil(project)
        End Try
    End Function
    ''' <summary>
    ''' The key is the trimmed borehole, an underscore, then the first 42 characters of the trimmed
    ''' layer code with spaces turned into underscores. Example: " B-1 " and "silty sand" give
    ''' "B-1_silty_sand". If both inputs are empty the key is "Unnamed".
    ''' </summary>
    Private Function CreateSoilKey(borehole As String, layerCode As String) As String
        Dim soilKey As String = ""
        If Not String.IsNullOrEmpty(borehole) Then soilKey = borehole.Trim()
        If Not String.IsNullOrEmpty(layerCode) Then
            If Not String.IsNullOrEmpty(soilKey) Then soilKey &= "_"
            Dim laycode = layerCode.Trim()
            soilKey &= laycode.Substring(0, Math.Min(42, laycode.Length)).Replace(" ", "_")
        End If

        ' Last resort
        If String.IsNullOrEmpty(soilKey) Then soilKey = "Unnamed"
        Return soilKey
    End Function
    ''' <summary>
    ''' Writes SVtot and SVeff back onto da. The unit weight factor defaults to 0.12 and is replaced
    ''' only when ElementLength exceeds 1.0, a lower threshold than the caller's 10.
    ''' </summary>
    Public Sub CalculateStressDependentPropertiesFromExplorationFixed(ByRef da As EarthPressure.SoilLayer2, ByVal db As ElementRecord, ByVal pwr As Double)
        'out: SVtot total vertical stress, SVeff effective vertical stress
        Dim soil_unit_weight_kN_m3 As Double = 120 / 1000
        Dim SVtot As Double
        Dim SVeff As Double

        If (db.ElementLength > 1.0) Then
            Dim convertedMoisture = SectionPropertyQueries.FieldConverter.ConvertFHWAFieldToDeepFND(db.ElementLength,
                                 "pcf", "kN/m3")
            If convertedMoisture.HasValue Then
                ' A successful conversion is divided by 10. When the converter returns no value,
                ' ElementLength is divided by 9.80665 and then by 10.
                soil_unit_weight_kN_m3 = convertedMoisture.Value / 10
                Console.WriteLine($"Unit weight conversion: {db.ElementLength} pcf → {convertedMoisture.Value} kN/m3")
            Else
                soil_unit_weight_kN_m3 = db.ElementLength / 9.80665 / 10
                Console.WriteLine($"Unit weight conversion: {db.ElementLength} pcf → {soil_unit_weight_kN_m3 * 10} kN/m3")
            End If

        End If

        ' SVtot is the layer's UnitWeightTotal multiplied by the factor chosen above.
        SVtot = da.UnitWeightTotal * soil_unit_weight_kN_m3

        ' The Math.Max floor of 1.0 means at least 10 is always subtracted from SVtot, whatever
        ' the difference between the factor and pwr.
        SVeff = SVtot - 10 * Math.Max(1.0, soil_unit_weight_kN_m3 - pwr)

        da.SVtot = SVtot
        da.SVeff = SVeff
        'return to aSoil variable calling subroutine
    End Sub
    ''' <summary>
    ''' A primary code wins only if it maps to a type of 0 or more. When db is also non-empty,
    ''' MapUSCSToASTMCode runs afterwards and sets both ColorCode and SoilType, so st survives only
    ''' when db is empty.
    ''' </summary>
    Private Sub MapUSCSCodeToSoilType(ByRef da As EarthPressure.SoilLayer2, ByVal db As String, Optional dbprim As String = "")

        ' Map USCS soil codes to DeepExcavation soil types and properties
        Dim soilCode As String
        If Not String.IsNullOrEmpty(dbprim) Then

            Dim st = EarthPressure.SoilLayer2.ConvertPrimaryDescriptionToSoilType(EarthPressure.SoilLayer2.GetSoilDescriptionPrimaryFromCode(dbprim.Trim))

            If (st >= 0) Then
                da.SoilType = st
                If Not String.IsNullOrEmpty(db) Then
                    MapUSCSToASTMCode(da, db.Trim.ToUpper)
                End If
                Console.WriteLine($"⚡ PRIMARY CODE USED: '{dbprim}' → SoilType {st}")
                Exit Sub
            End If

        End If
        ' With no usable primary code and no USCS code, the layer becomes type 1 with ColorCode 0.
        If String.IsNullOrEmpty(db) Then
            da.SoilType = 1
            da.ColorCode = 0
        Else
            soilCode = db.Trim.ToUpper
            MapUSCSToASTMCode(da, soilCode)

        End If
    End Sub
    ' SoilLayer2.SoilType codes as EnsureValidUnitWeight reads them (0 sand, 1 clay, 2 rock,
    ' 3 peat); that table holds one clay code, so soft and stiff clay share it.
    Private Enum SoilTypeEnum
        Sand = 0
        ClaySoft = 1
        ClayStiff = 1
        Rock = 2
        Peat_OrganicSoil = 3
    End Enum
    ' SoilLayer2.ColorCode water states; 0 (dry) is the default set for an empty code.
    Private Enum WetEnum
        Dry = 0
        SatDrained = 1
        SatUndrained = 2
    End Enum
    ''' <summary>
    ''' Expects a trimmed, upper-case code that includes the ASTM prefix. The first matching Case
    ''' wins, and every branch sets both SoilType and ColorCode.
    ''' </summary>
    Private Sub MapUSCSToASTMCode(ByRef da As EarthPressure.SoilLayer2, ByVal db As String)

        'sand general 
        Select Case db


            Case "ASTMSW"
                da.ColorCode = WetEnum.Dry
                da.SoilType = SoilTypeEnum.Sand
            Case "ASTMML" ' i.e. siltstone, tuff
                da.ColorCode = WetEnum.Dry
                da.SoilType = SoilTypeEnum.Rock
            Case "ASTMGW"
                da.ColorCode = WetEnum.SatDrained
                da.SoilType = SoilTypeEnum.Sand
            Case "ASTMSM"
                da.ColorCode = WetEnum.SatDrained
                da.SoilType = SoilTypeEnum.Sand
            Case "ASTMGC"
                da.ColorCode = WetEnum.SatDrained
                da.SoilType = SoilTypeEnum.Sand
            Case "ASTMGM"
                da.ColorCode = WetEnum.SatDrained
                da.SoilType = SoilTypeEnum.Sand
            'Soft Clays
            Case "ASTMOL"

                da.ColorCode = WetEnum.SatDrained
                da.SoilType = SoilTypeEnum.ClayStiff
            Case "ASTMOH"

                da.ColorCode = WetEnum.SatDrained
                da.SoilType = SoilTypeEnum.ClayStiff
            Case "ASTMCL"
                da.ColorCode = WetEnum.SatDrained
                da.SoilType = SoilTypeEnum.ClaySoft
            Case "ASTMPT" 'organic matter peat
                da.ColorCode = WetEnum.SatDrained
                da.SoilType = SoilTypeEnum.Peat_OrganicSoil
            Case "ASTMGP"
                da.ColorCode = WetEnum.SatUndrained
                da.SoilType = SoilTypeEnum.Sand
            Case "ASTMCH"
                da.ColorCode = WetEnum.SatUndrained
                da.SoilType = SoilTypeEnum.ClaySoft
            Case "ASTMCL", "ASTMCH", "ASTMOL"
                da.ColorCode = WetEnum.SatUndrained
                da.SoilType = SoilTypeEnum.ClaySoft
            Case "ASTMSP"
                da.ColorCode = WetEnum.SatUndrained
                da.SoilType = SoilTypeEnum.ClaySoft
            Case Else
                ' Default for unknown soil types that contain comma
                If db.Contains(",") Then
                    ' Only the second comma-separated part is mapped, untrimmed. "X,ASTMML" maps
                    ' to rock, but "X, ASTMML" falls through to sand and dry. That part contains
                    ' no comma, so the recursion goes at most one level deep.
                    Dim al As String() = db.Split(CType(",", Char))
                    Dim dbTmp = al(1)
                    MapUSCSToASTMCode(da, dbTmp)
                    Return
                Else
                    ' Default for unknown soil types
                    da.SoilType = SoilTypeEnum.Sand
                    da.ColorCode = WetEnum.Dry
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Unit weights of 1.0 or less count as unset, and the table assigns a total and dry pair by
    ''' SoilType. Every pair in the table has a dry value above 1.0, so the final line only changes
    ''' layers whose total was already valid.
    ''' </summary>
    Private Sub EnsureValidUnitWeight(ByRef soil As EarthPressure.SoilLayer2)
        If soil.UnitWeightTotal <= 1.0 Then
            ' Assign reasonable default based on soil type
            Select Case soil.SoilType
                Case 1 : soil.UnitWeightTotal = 32.4 : soil.UnitWeightDry = 84.7      ' Clay
                Case 0 : soil.UnitWeightTotal = 38.4 : soil.UnitWeightDry = 49.7      ' Sand
                Case 2 : soil.UnitWeightTotal = 84.7 : soil.UnitWeightDry = 9.8       ' Rock  
                Case 3 : soil.UnitWeightTotal = 9.9 : soil.UnitWeightDry = 38.4       ' Peat
                Case 5 : soil.UnitWeightTotal = 31.2 : soil.UnitWeightDry = 31.2      ' Organic
                Case 4 : soil.UnitWeightTotal = 49.7 : soil.UnitWeightDry = 37.5      ' Custom
                Case Else : soil.UnitWeightTotal = 38.4 : soil.UnitWeightDry = 49.7   ' Default
            End Select


            Console.WriteLine($"Assigned default unit weight for {soil.Name}: {soil.UnitWeightTotal} / {soil.UnitWeightDry} kN/m3")
        End If

        ' A dry weight that is still unset is derived from the total, so a total of 20 with a dry
        ' of 0 gives a dry of 10.
        If soil.UnitWeightDry <= 1.0 AndAlso soil.UnitWeightTotal > 1.0 Then soil.UnitWeightDry = soil.UnitWeightTotal - 10
    End Sub
    ''' <summary>
    ''' Minimum is read as unit weight in pcf, Maximum as friction angle, and Average as a strength.
    ''' Each is applied only when it has a value, and a converted value of 1.0 or less is ignored.
    ''' </summary>
    Private Sub ApplyFHWAPropertiesToSoilFixed(ByRef newSoil As EarthPressure.SoilLayer2, fhwaProps As FhwaProperties, ByRef project As CountryLookup.ProjectModel)

        ' Apply unit weight with conversion
        If fhwaProps.Minimum.HasValue Then
            Dim convertedUnitWeight = SectionPropertyQueries.FieldConverter.ConvertFHWAFieldToDeepFND(fhwaProps.Minimum, "pcf", "kN/m3")
            If convertedUnitWeight.HasValue AndAlso convertedUnitWeight.Value > 1.0 Then
                newSoil.UnitWeightTotal = convertedUnitWeight.Value
                ' The dry unit weight is always 1.5 below the converted total, so a converted 18
                ' gives a dry of 16.5.
                newSoil.UnitWeightDry = convertedUnitWeight.Value - 1.5
                Debug.WriteLine($"Applied FHWA unit weight: {fhwaProps.Minimum} pcf → {convertedUnitWeight.Value} kN/m3")
            End If
        End If


        ' Apply friction angle    
        If fhwaProps.Maximum.HasValue Then
            ' One friction angle sets the working angle, the peak angle and the constant-volume
            ' angle alike.
            newSoil.FrictionAngle = fhwaProps.Maximum.Value
            newSoil.FRpeak = newSoil.FrictionAngle
            newSoil.ConstantVolumeFrictionAngle = newSoil.FrictionAngle
        End If

        ' Apply undrained shear strength
        If fhwaProps.Average.HasValue Then
            Dim convertedStrength = SectionPropertyQueries.FieldConverter.ConvertFHWAFieldToDeepFND(fhwaProps.Average, "pcf", "kN/m2")
            If convertedStrength.HasValue AndAlso convertedStrength.Value > 1.0 Then
                ' Both enum members equal 1, so this test is the same as SoilType = 1. Values
                ' above 98.0665 are divided by 98.0665, so 196.133 becomes 2.0 while 50 is kept as
                ' it is.
                If newSoil.SoilType = SoilTypeEnum.ClayStiff Or newSoil.SoilType = SoilTypeEnum.ClaySoft Then
                    If convertedStrength.Value > 9.80665 * 10 Then
                        newSoil.UndrainedShearStrength = convertedStrength.Value / (9.80665 * 10)
                        Debug.WriteLine($"Detected $ symbol in Su value: converting unit weight from {convertedStrength.Value} to {convertedStrength.Value} pcf")
                    Else
                        newSoil.UndrainedShearStrength = convertedStrength.Value
                    End If
                    ' For clayey soils, default to undrained condition
                    newSoil.IsUndrained = True
                    newSoil.IsDrained = False
                    ' Cohesion starts at 1 for clay. When a friction angle above 1 is also
                    ' present, cohesion takes the Su value and IsDrained becomes True while
                    ' IsUndrained stays True.
                    newSoil.Cohesion = 1
                    If fhwaProps.Maximum.HasValue Then
                        If (fhwaProps.Maximum.Value > 1) Then
                            newSoil.Cohesion = newSoil.UndrainedShearStrength
                            newSoil.IsDrained = True
                            Debug.WriteLine($"FHWA properties take precedence: used full friction angle {newSoil.Cohesion} for {newSoil.FrictionAngle} degrees)")
                        End If
                    End If
                Else
                    ' Sand
                    newSoil.Cohesion = convertedStrength.Value
                    ' Non-clay layers keep the converted strength as cohesion, become drained
                    ' only, and get a placeholder Su of 1.
                    newSoil.IsDrained = True
                    newSoil.IsUndrained = False
                    newSoil.UndrainedShearStrength = 1

                    Debug.WriteLine($"Applied drained shear strength: {fhwaProps.Average} pcf → {convertedStrength.Value} kN/m2")
                End If
            End If
        End If


        ' Default unit weight if still not set from FHWA or description
        If (newSoil.UnitWeightTotal <= 1.0) Then
            ' Runs only when neither the FHWA conversion nor any earlier step left a total unit
            ' weight above 1.0.
            SetDefaultSoilProperties(newSoil, project)
        End If

    End Sub




End Module
