Partial Module SectionPropertyQueries

    ''' <summary>
    ''' Helper function to convert Color to HSV color space
    ''' </summary>
    Private Sub ColorToHSV(ByVal color As Color, ByRef hue As Single, ByRef saturation As Single, ByRef brightness As Single)
        Dim max As Single = Math.Max(color.R / 255.0F, Math.Max(color.G / 255.0F, color.B / 255.0F))
        Dim min As Single = Math.Min(color.R / 255.0F, Math.Min(color.G / 255.0F, color.B / 255.0F))
        Dim delta As Single = max - min

        brightness = max

        If (max = 0) Then
            saturation = 0
        Else
            saturation = delta / max
        End If

        If (delta = 0) Then
            hue = 0
        ElseIf (max = color.R / 255.0F) Then
            hue = ((color.G / 255.0F - color.B / 255.0F) / delta) Mod 6
        ElseIf (max = color.G / 255.0F) Then
            hue = (color.B / 255.0F - color.R / 255.0F) / delta + 2
        Else
            hue = (color.R / 255.0F - color.G / 255.0F) / delta + 4
        End If

        hue *= 60

        If (hue < 0) Then
            hue += 360
        End If
    End Sub

    ''' <summary>
    ''' Helper function to convert HSV to Color
    ''' </summary>
    Private Function HSVToColor(ByVal hue As Single, ByVal saturation As Single, ByVal brightness As Single) As Color
        Dim h As Single = hue / 60.0F
        Dim c As Single = brightness * saturation
        Dim x As Single = c * (1 - Math.Abs((h Mod 2) - 1))
        Dim m As Single = brightness - c

        Dim r As Single, g As Single, b As Single

        If (hue >= 0 AndAlso hue < 60) Then
            r = c
            g = x
            b = 0
        ElseIf (hue >= 60 AndAlso hue < 120) Then
            r = x
            g = c
            b = 0
        ElseIf (hue >= 120 AndAlso hue < 180) Then
            r = 0
            g = c
            b = x
        ElseIf (hue >= 180 AndAlso hue < 240) Then
            r = 0
            g = x
            b = c
        ElseIf (hue >= 240 AndAlso hue < 300) Then
            r = x
            g = 0
            b = c
        Else
            r = c
            g = 0
            b = x
        End If

        Dim red As Integer = CInt((r + m) * 255)
        Dim green As Integer = CInt((g + m) * 255)
        Dim blue As Integer = CInt((b + m) * 255)

        Return Color.FromArgb(255, red, green, blue)
    End Function

    ' Default boring top elevation when the project gives none (the same 0.0 that CreateBoringsFromFHWA starts from).
    Private Const defBoringTopElevation As Double = 0.0

    Public Sub ImportBoringDataFromFHWAEnhanced(pExplorationData As FhwaProject, ByRef project As CountryLookup.ProjectModel)

        If pExplorationData Is Nothing Then
            Exit Sub
        End If

        Try
            ' Get the correct surface elevation (NPA field) 
            Dim boringElevation As Double = defBoringTopElevation
            If pExplorationData.ProjectInfo.SiteArea.HasValue Then
                Dim boringElevationString As Nullable(Of Double) = FieldConverter.ConvertFHWAFieldToDeepFND(pExplorationData.ProjectInfo.SiteArea,
                                                                                             "National Geodetic Vertical Datum of 1929 (NGVD29) ",
                                                                                             "NPA")

                If boringElevationString.HasValue Then
                    boringElevation = boringElevationString.Value
                End If
            End If

            ' Create soils from the boring data
            CreateSoilsFromFHWADataFixed(pExplorationData, project, boringElevation)

            ' Create borings from the exploration data
            CreateBoringsFromFHWADataFixed(pExplorationData, project, boringElevation)

            ' Simplify soil names
            EarthPressure.SoilLayer2.SimplifyLongSoilNames(project.Sleeves)

        Catch ex As Exception
            Throw New Exception($"Error exporting boring data fromFHWA: {ex.Message}", ex)
        End Try
    End Sub


    Private Sub CreateSoilsFromFHWADataFixed(pExplorationData As FhwaProject, ByRef project As CountryLookup.ProjectModel, boringTopElevation As Double)
        ' Initialize the soil database
        EarthPressure.SoilLayer2.ResizeList(project.Sleeves, 0)

        ' Create a dictionary of unique soil layers
        Dim uniqueSoils As New Dictionary(Of String, FhwaProperties)()

        ' Collect unique soil layers by name and characteristics
        For Each layer In pExplorationData.LabTests
            Try
                Dim soilKey As String = CreateSoilKey(layer.Remarks2, layer.SourceName)

                ' Add to dictionary if not already present
                If Not uniqueSoils.ContainsKey(soilKey) Then
                    uniqueSoils(soilKey) = layer
                End If

            Catch ex As Exception
                Console.WriteLine($"Error processing soil layer: {ex.Message}")
            End Try
        Next

        ' Create soils for each unique layer
        For Each kvp In uniqueSoils
            Try
                Dim soil As EarthPressure.SoilLayer2 = CreateSoilFromFHWALayerFixed(kvp.Value, pExplorationData, boringTopElevation, project)
                If soil IsNot Nothing Then
                    soil.Pref = 1.0 ' Default reference pressure
                    soil.UseInVariation = True
                    project.Sleeves.Add(soil)
                End If
            Catch ex As Exception
                Console.WriteLine($"Error creating soil from layer: {ex.Message}")
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Create soil from FHWA layer data
    ''' </summary>
    Private Function CreateSoilFromFHWALayerFixed(pLayer As FhwaProperties,
                                                 pExplorationData As FhwaProject,
                                                 boringElevation As Double,
                                                 ByRef project As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2

        ' Create new soil
        Dim pSoil As New EarthPressure.SoilLayer2(False)

        Dim wasFoundInApp As Boolean

        Dim foundSoil As EarthPressure.SoilLayer2 = Nothing

        ' Set soil name and description from FHWA data
        Try
            pSoil.Name = CreateSoilKey(pLayer.Remarks2, pLayer.SourceName)
            pSoil.Description = pLayer.SourceName

            If pSoil.Description.StartsWith("_") Then
                pSoil.Name = pSoil.Name
            End If

            wasFoundInApp = False

            ' Extract soil properties from description first
            If Not String.IsNullOrEmpty(pLayer.SourceName) Then
                Try
                    ' Extract mean particle size for better soil classification
                    Dim meanParticleSize As Double = 0.1 ' Default for sand/clay

                    ' Convert particle size if available
                    If pLayer.ReadingValue > 0 Then
                        Dim convertedSize = FieldConverter.ConvertFHWAFieldToDeepFND(pLayer.ReadingValue, "Millimeters", "Inches")
                        If convertedSize.HasValue Then
                            meanParticleSize = convertedSize.Value / 25.4
                        End If
                    End If

                    ' Extract primary soil type from soil code
                    Dim soilCode As String = pLayer.SampleCode

                    Dim primaryType As Integer = -1
                    If soilCode IsNot Nothing AndAlso soilCode <> "" Then
                        primaryType = EarthPressure.SoilLayer2.ConvertPrimaryDescriptionToSoilType(EarthPressure.SoilLayer2.GetSoilDescriptionPrimaryFromCode(soilCode))
                    End If

                    ' Now create soil with chart code
                    foundSoil = SoilDescriptionModule.SoilFactory.CreateSoilFromDatasetDescription(pLayer.SourceName, meanParticleSize, boringElevation, primaryType)

                    If foundSoil IsNot Nothing Then
                        ' Copy properties from foundSoil
                        pSoil.SoilType = foundSoil.SoilType
                        pSoil.ColorCode = foundSoil.ColorCode
                        pSoil.FrictionAngle = foundSoil.FrictionAngle
                        pSoil.Cohesion = foundSoil.Cohesion
                        pSoil.UndrainedShearStrength = foundSoil.UndrainedShearStrength
                        pSoil.UnitWeightTotal = foundSoil.UnitWeightTotal
                        pSoil.UnitWeightDry = foundSoil.UnitWeightDry
                        pSoil.ElasticModulus = foundSoil.ElasticModulus
                        pSoil.PYmodel = foundSoil.PYmodel
                        pSoil.IsUndrained = foundSoil.IsUndrained
                        pSoil.IsDrained = foundSoil.IsDrained
                        pSoil.ModulusExponent = foundSoil.ModulusExponent
                        pSoil.FRpeak = foundSoil.FRpeak
                        pSoil.ConstantVolumeFrictionAngle = foundSoil.ConstantVolumeFrictionAngle
                        pSoil.NormalisedOcr = foundSoil.NormalisedOcr
                        pSoil.kReese = foundSoil.kReese
                        pSoil.e50 = foundSoil.e50
                        pSoil.OCR = foundSoil.OCR
                        pSoil.KoNormallyConsolidated = pSoil.KoNormallyConsolidated

                        ' Mark as processed successfully
                        wasFoundInApp = True

                        Console.WriteLine($"Created soil from description: {pSoil.Name}, Type: {pSoil.SoilType}")
                    End If
                Catch ex As Exception
                    Console.WriteLine($"Error parsing soil description: {ex.Message}")
                End Try
            End If

            ' If not processed from description, use code or USCS mapping
            If Not (wasFoundInApp) Then
                ' Apply USCS defaults based on soil type
                MapUSCSCodeToSoilType(pSoil, pLayer.Remarks2, "")
                Console.WriteLine($"Created soil from USCS code: {pSoil.Name}, Type: {pSoil.SoilType}")
            End If

            ' Apply FHWA properties (SPT/CPT data, etc.)
            ApplyFHWAPropertiesToSoilFixed(pSoil, pLayer, project)

            ' Enhance soil Su if from description (for NC clay might be higher)
            If foundSoil IsNot Nothing AndAlso foundSoil.SoilType = 1 AndAlso foundSoil.UndrainedShearStrength > 1.5 * pSoil.UndrainedShearStrength Then
                pSoil.UndrainedShearStrength = foundSoil.UndrainedShearStrength
            End If

            ' Validate and calculate stress-dependent properties
            CalculateStressDependentPropertiesFixed(pSoil, pLayer, boringElevation)

            SetAnalysisParameters(pSoil)

            ApplySPTCPTCorrelations(pSoil, pExplorationData)

            ' Set specific unit weight if chart code or FHWA code gave us any issues
            EnsureValidUnitWeight(pSoil)

            ' Set default color based on soil type
            pSoil.Color = GetSoilTypeColor(pSoil.SoilType)

            Return pSoil

        Catch ex As Exception
            Console.WriteLine($"Error creating soil from FHWA layer {pSoil.Name}: {ex.Message}")
            ' Return a default soil if creation fails
            Return CreateDefaultSoil(project)
        End Try
    End Function

    ''' <summary>
    ''' Creates borings from the FHWA exploration layers
    ''' </summary>
    Public Sub CreateBoringsFromFHWADataFixed(pExplorationData As FhwaProject, ByRef project As CountryLookup.ProjectModel, boringTopElevation As Double)
        project.Borings.Clear()
        project.Borings.Add(New BoringHelpers.Boring(False, False))

        ' Group exploration layers by boring ID
        Dim layersByBoring = pExplorationData.Inspections.GroupBy(Function(l) l.ElementCode)

        ' Get default boring elevation
        Dim boringElevation As Double

        boringElevation = 0.0
        If pExplorationData.ProjectInfo.SiteElevation.HasValue Then
            Dim boringElevationString = FieldConverter.ConvertFHWAFieldToDeepFND(pExplorationData.ProjectInfo.SiteElevation, "National Geodetic Vertical Datum of 1929 (NGVD29) ", "FT")
            If boringElevationString.HasValue Then
                boringElevation = boringElevationString.Value
            End If
        End If

        ' Create a boring for each boring ID
        For Each boringGroup In layersByBoring
            Try
                Dim pExpBoring As BoringLog = pExplorationData.Borings.FirstOrDefault(Function(b) b.Operator = boringGroup.Key)

                ' Create boring
                Dim pBoring As New BoringHelpers.Boring(False, False)

                pBoring.Name = boringGroup.Key

                ' Remove the default layer
                If pBoring.Layers.Count > 1 Then
                    pBoring.Layers.RemoveAt(1)
                End If

                ' Set X and Y coordinates
                If Not pExpBoring Is Nothing Then
                    If pExpBoring.Load.HasValue And pExpBoring.Settlement.HasValue Then
                        Dim xCoord = FieldConverter.ConvertFHWAFieldToDeepFND(pExpBoring.Load, "Feet", "IN")
                        Dim yCoord = FieldConverter.ConvertFHWAFieldToDeepFND(pExpBoring.Settlement, "Feet", "IN")

                        If xCoord.HasValue Then pBoring.X = xCoord.Value
                        If yCoord.HasValue Then pBoring.Y = yCoord.Value
                    End If

                    ' Set boring elevation (Z coordinate)
                    If pExpBoring.Stress.HasValue Then
                        Dim elConverted As Nullable(Of Double) = FieldConverter.ConvertFHWAFieldToDeepFND(pExpBoring.Stress, "Feet", "FT")
                        If elConverted.HasValue Then
                            pBoring.Z = elConverted.Value
                            Console.WriteLine($"Converted elevation {pExpBoring.Stress} to {elConverted.Value}")
                        Else
                            pBoring.Z = boringElevation
                        End If
                    Else
                        pBoring.Z = boringElevation
                    End If
                Else
                    pBoring.X = project.Borings.Count * 10
                    pBoring.Y = 0.0
                    pBoring.Z = boringElevation
                End If

                ' Sort layers by depth
                Dim sortedLayers = boringGroup.OrderBy(Function(l) l.ElementLength).ToList()

                ' Add soil layers to boring
                Dim layerTop As Double = 0
                For Each layer In sortedLayers
                    layer.DepthTop = layerTop
                    layerTop = layer.ElementLength

                    ' Find or create soil type
                    Dim soilKey As String = CreateSoilKeyFromExplorationLayer(layer)
                    Dim soilIndex As Integer = EarthPressure.SoilLayer2.returnIndexFromName(project.Sleeves, soilKey, layer.ElementStatus)

                    If soilIndex < 0 Then
                        ' Create new soil if not found
                        Dim newSoil As EarthPressure.SoilLayer2 = CreateSoilFromExplorationLayerFixed(layer, pExplorationData, boringTopElevation, project)
                        If Not newSoil Is Nothing Then
                            project.Sleeves.Add(newSoil)
                            soilIndex = project.Sleeves.Count - 1
                        End If
                    End If

                    ' Create soil layer if we have a valid soil index
                    If soilIndex >= 0 Then

                        Dim pLayer As New BoringHelpers.SoilLayer

                        ' The depth to the bottom of the layer is in feet
                        Dim depthInPD As Nullable(Of Double) = FieldConverter.ConvertFHWAFieldToDeepFND(layer.ElementLength, "Feet", "Pda")

                        ' Calculate the bottom elevation
                        If depthInPD.HasValue Then
                            pLayer.EL = pBoring.Z - depthInPD.Value
                            Console.WriteLine($"Calculated layer elevation: Depth={layer.ElementLength}ft, El={depthInPD.Value}ft")
                        Else
                            ' Try automatic field matching as backup
                            Dim autoConverted = FieldConverter.AutoConvertFHWAField(layer.ElementLength, "Bottom of Layer", "Bottom_Depth")
                            If autoConverted.HasValue Then
                                pLayer.EL = pBoring.Z - autoConverted.Value
                                Console.WriteLine($"Auto-converted depth: {layer.ElementLength}ft -> EL={autoConverted.Value}ft")
                            Else
                                ' Basic default conversion: depth in feet to depth in Pda
                                Dim defaultDepth As Double = layer.ElementLength / 12.0
                                pLayer.EL = pBoring.Z - defaultDepth
                                Console.WriteLine($"Default depth conversion: {layer.ElementLength}ft -> EL={defaultDepth}ft")
                            End If
                        End If

                        pLayer.SoilTypeIndex = soilIndex

                        ' OCR from the layer data
                        If layer.Velocity.HasValue AndAlso layer.Velocity.Value > 0 Then
                            pLayer.OCR = Math.Max(1.0, layer.Velocity.Value)
                        Else
                            ' Use the OCR of the soil if no explicit data
                            pLayer.OCR = Math.Max(1.0, project.Sleeves(soilIndex).OCR)
                            project.Sleeves(soilIndex).KoNormallyConsolidated = 1.0 - Math.Sin(GeometryHelpers.ToRadians(project.Sleeves(soilIndex).FrictionAngle))
                        End If

                        ' Ko from the layer data
                        If layer.Pressure.HasValue AndAlso layer.Pressure.Value > 0 Then
                            pLayer.Ko = layer.Pressure.Value
                        Else
                            ' Calculate Ko from OCR
                            pLayer.Ko = ComputeRestingLateralCoefficient(project.Sleeves(soilIndex), pLayer.OCR)
                            project.Sleeves(soilIndex).KoNormallyConsolidated = 1.0 - Math.Sin(GeometryHelpers.ToRadians(project.Sleeves(soilIndex).FrictionAngle))
                        End If

                        pLayer.EL = System.Math.Round(pLayer.EL, 3)

                        pBoring.Layers.Add(pLayer)

                    End If

                Next


                Dim totalDepth As Double

                ' Add the boring if it has layers
                If pBoring.Layers.Count > 1 Then

                    totalDepth = boringElevation - pBoring.Layers(1).EL

                    pBoring.ReturnBottomElevation(boringElevation)

                    ' Shift the layers by the total depth
                    For i = 1 To pBoring.Layers.Count - 1 Step 1
                        pBoring.Layers(i).EL += totalDepth
                    Next

                    pBoring.Layers(0).EL = pBoring.Z

                    project.Borings.Add(pBoring)

                End If

            Catch ex As Exception
                Console.WriteLine($"Error creating boring '{boringGroup.Key}': {ex.Message}")
            End Try
        Next

        For i = 1 To project.Borings.Count - 1 Step 1
            If project.Borings(i).Layers.Count > 3 Then
                project.Borings(i).ExplodeBoringLayers(project.Sleeves)
            End If
        Next

    End Sub

    Private Function CreateSoilKeyFromExplorationLayer(layer As ElementRecord) As String
        Dim soilKey As String = ""
        ' Use soil type and description as key
        If Not String.IsNullOrEmpty(layer.ElementType) Then
            soilKey = layer.ElementType.Trim()
        ElseIf Not String.IsNullOrEmpty(layer.ElementMaterial) Then
            soilKey = layer.ElementMaterial.Trim()
        End If

        ' Add description if available
        If Not String.IsNullOrEmpty(layer.ElementStatus) Then
            If Not String.IsNullOrEmpty(soilKey) Then
                soilKey &= " - "
            End If
            ' Use first 42 characters of description
            Dim description As String = layer.ElementStatus.Trim().Replace("_", " - ")
            soilKey &= description.Substring(0, Math.Min(42, description.Length))
        End If

        If String.IsNullOrEmpty(soilKey) Then
            soilKey = "Unknown"
        End If

        Return soilKey
    End Function

End Module
