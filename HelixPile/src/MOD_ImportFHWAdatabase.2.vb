' Rebuilds the project's borings from imported FHWA exploration data and creates or reuses soil
' definitions for each logged layer. The main routine groups exploration layers by exploration
' name and builds one boring per group. For each layer it builds a name key and looks it up in
' P3.Sleeves; an unmatched key produces a new soil that is appended there, and the layer stores
' that soil's index. A new soil takes its type from the description classifier or the code
' mapping, then exploration-interpreted values, stresses at half the bottom depth, correlations
' and default unit weights. Each boring's layer elevations are then shifted so the shallowest
' layer bottom sits at the project reference elevation.
Partial Module MOD_ImportFHWAdatabase

    ''' <summary>
    ''' Replaces every boring in P3 with one per exploration name that has at least one imported
    ''' layer. New soils are appended to P3.Sleeves. gwtDepth is used only for the stresses of newly
    ''' created soils.
    ''' </summary>
    Public Sub CreateBoringsFromFHWADataFixed(ByVal projectData As FHWAProjectData, ByRef P3 As CountryLookup.ProjectModel, ByVal gwtDepth As Double)

        ' Clear existing borings
        P3.Borings.Clear()
        ' Imported borings are appended after this entry, so the first imported boring lands at
        ' index 1 and P3.Borings.Count is never zero inside the loop below.
        P3.Borings.Add(New BoringHelpers.Boring(False))

        ' Group exploration soil layers by exploration ID
        Dim explorationLayerGroups = projectData.ExplorationSoilLayers.
            GroupBy(Function(esl) esl.ExplorationName)

        ' Get reference elevation using proper unit conversion
        Dim referenceElevation As Double = 0.0
        ' Without a convertible project elevation the reference stays at 0.0. Borings with no
        ' ground elevation of their own use this reference, and every boring's layers are later
        ' shifted relative to it.
        If projectData.ProjectInfo.ReferenceElevation.HasValue Then
            ' Use unit converter to get proper elevation
            Dim converted = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                projectData.ProjectInfo.ReferenceElevation, "tbl_Project", "dbl_GroundElevation")
            If converted.HasValue Then
                referenceElevation = converted.Value
            End If
        End If

        ' Process each exploration to create borings
        For Each explorationGroup In explorationLayerGroups
            ' An exception anywhere in one exploration is caught below and that exploration's
            ' boring is not added. Soils already appended to P3.Sleeves for it stay in place, and
            ' the loop moves on to the next exploration.
            Try
                ' Find the FHWA boring for this exploration
                Dim fhwaBoring = projectData.Borings.FirstOrDefault(Function(b) b.BoringName = explorationGroup.Key)

                ' The element at index 0 is kept and later set to the boring's ground elevation,
                ' so imported layers occupy indices 1 and up; only the element at index 1 is
                ' removed, and only once.
                Dim newBoring As New BoringHelpers.Boring(False)
                newBoring.Name = explorationGroup.Key
                ' If this check were dropped, a second entry left by the constructor would sit at
                ' index 1 and become the reference layer for the elevation offset computed after
                ' the layer loop.
                If newBoring.Layers.Count > 1 Then
                    newBoring.Layers.RemoveAt(1)
                End If

                ' Set boring properties from FHWA data with proper unit conversions
                If fhwaBoring IsNot Nothing Then
                    ' Get coordinates if available
                    If fhwaBoring.Easting.HasValue And fhwaBoring.Northing.HasValue Then
                        ' Coordinates are taken only when the exploration has both easting and
                        ' northing. Otherwise X and Y keep the values set by the Boring
                        ' constructor.
                        Dim eastingConverted = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                            fhwaBoring.Easting, "tbl_Exploration", "dbl_Easting")
                        Dim northingConverted = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                            fhwaBoring.Northing, "tbl_Exploration", "dbl_Northing")

                        If eastingConverted.HasValue Then newBoring.X = eastingConverted.Value
                        If northingConverted.HasValue Then newBoring.Y = northingConverted.Value
                    End If

                    ' Get ground elevation if available
                    If fhwaBoring.GroundElevation.HasValue Then
                        ' The ground elevation falls back to the project reference elevation when
                        ' the exploration has no ground elevation or its value cannot be
                        ' converted.
                        Dim groundElevConverted = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                            fhwaBoring.GroundElevation, "tbl_Exploration", "dbl_GroundElevation")
                        If groundElevConverted.HasValue Then
                            newBoring.Z = groundElevConverted.Value
                            Console.WriteLine($"Converted exploration ground elevation: {fhwaBoring.GroundElevation} -> {groundElevConverted.Value} m")
                        Else
                            newBoring.Z = referenceElevation
                        End If
                    Else
                        newBoring.Z = referenceElevation
                    End If
                Else
                    ' Set default position if no FHWA boring data
                    newBoring.X = P3.Borings.Count * 10
                    newBoring.Y = 0
                    newBoring.Z = referenceElevation
                End If

                ' Get soil layers for this exploration, ordered by depth
                Dim soilLayers = explorationGroup.OrderBy(Function(esl) esl.DepthToBottom).ToList()

                ' Create soil layer objects for this boring
                For Each fhwaLayer In soilLayers
                    ' Create or find corresponding DeepFND soil
                    Dim soilName = CreateSoilKeyFromExplorationLayer(fhwaLayer)
                    ' Soils are shared between borings by key. A later layer with the same key
                    ' reuses the soil built from the first layer, including its stresses computed
                    ' at that layer's depth.
                    Dim currentSoilIndx = EarthPressure.SoilLayer2.returnIndexFromName(P3.Sleeves, soilName, fhwaLayer.LayerDescription)

                    ' A negative index means no match, so a soil is created from this layer. If
                    ' creation returns Nothing the index stays negative and the layer is skipped
                    ' entirely.
                    If currentSoilIndx < 0 Then
                        ' Create new soil from exploration layer data
                        Dim newSoil = CreateSoilFromExplorationLayerFixed(fhwaLayer, projectData, gwtDepth, P3)
                        If newSoil IsNot Nothing Then
                            P3.Sleeves.Add(newSoil)
                            currentSoilIndx = P3.Sleeves.Count - 1
                        End If
                    End If

                    ' The layer's EL is the elevation of its bottom: ground elevation minus depth
                    ' to bottom. For example, Z = 100 with a depth of 3.5 m gives EL = 96.5.
                    If currentSoilIndx >= 0 Then
                        Dim layer As New SoilLayer
                        Dim convertedDepth = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                            fhwaLayer.DepthToBottom, "tbl_ExplorationSoilLayerBoring", "dbl_KeyDepthToBottom")

                        ' Three conversions are tried in turn: the field-specific converter, then
                        ' the auto-converter told the value is in millimetres, then a plain
                        ' division by 1000. A depth of 3500 therefore becomes 3.5 m if the first
                        ' two return no value.
                        If convertedDepth.HasValue Then
                            layer.EL = newBoring.Z - convertedDepth.Value
                            Console.WriteLine($"Converted layer depth: {fhwaLayer.DepthToBottom} -> {convertedDepth.Value} m")
                        Else
                            ' Auto-convert layer depth
                            Dim autoConverted = FHWAUnitConverter.AutoConvertFHWAField(
                                    fhwaLayer.DepthToBottom, "DepthToBottom", "mm")
                            ' When the auto-converter also fails, the fallback below assumes
                            ' millimetres and divides by 1000.
                            If autoConverted.HasValue Then
                                layer.EL = newBoring.Z - autoConverted.Value
                                Console.WriteLine($"Auto-converted layer depth: {fhwaLayer.DepthToBottom} mm -> {autoConverted.Value} m")
                            Else
                                ' Manual conversion as fallback
                                layer.EL = newBoring.Z - (fhwaLayer.DepthToBottom / 1000.0)
                                Console.WriteLine($"Manual conversion layer depth: {fhwaLayer.DepthToBottom} mm -> {(fhwaLayer.DepthToBottom / 1000.0)} m")
                            End If
                        End If

                        layer.SoilTypeIndex = currentSoilIndx

                        ' A positive interpreted OCR is used but clamped to at least 1, so 0.8
                        ' becomes 1. Otherwise the soil's own OCR is used, also clamped to at
                        ' least 1.
                        If fhwaLayer.OCRInterpreted IsNot Nothing Then
                            If fhwaLayer.OCRInterpreted > 0 Then
                                layer.OCR = Math.Max(1, fhwaLayer.OCRInterpreted.Value)
                            Else
                                layer.OCR = Math.Max(1, P3.Sleeves(currentSoilIndx).OCR)
                                ' Whenever the layer OCR comes from the soil, the shared soil's
                                ' normally consolidated Ko is reset to 1 − sin φ. A 30° friction
                                ' angle gives 0.5. The reset changes the soil for every layer that
                                ' references it.
                                P3.Sleeves(currentSoilIndx).KoNormallyConsolidated = 1 - Math.Sin(GeometryHelpers.ToRadians(P3.Sleeves(currentSoilIndx).FrictionAngle))
                            End If
                        Else
                            layer.OCR = Math.Max(1, P3.Sleeves(currentSoilIndx).OCR)
                            P3.Sleeves(currentSoilIndx).KoNormallyConsolidated = 1 - Math.Sin(GeometryHelpers.ToRadians(P3.Sleeves(currentSoilIndx).FrictionAngle))
                        End If

                        ' OCR is resolved first because Ko_nOCR takes the layer's OCR. A positive
                        ' interpreted Ko is used unchanged, with no clamping.
                        If fhwaLayer.KoInterpreted IsNot Nothing Then
                            If fhwaLayer.KoInterpreted > 0 Then
                                layer.Ko = fhwaLayer.KoInterpreted
                            Else
                                ' Ko_nOCR runs before the shared soil's normally consolidated Ko
                                ' is recomputed on the next line. It therefore sees whatever value
                                ' the soil held at call time, which is already 1 − sin φ only if
                                ' the OCR branch above also used the soil.
                                layer.Ko = Ko_nOCR(P3.Sleeves(currentSoilIndx), layer.OCR)
                                P3.Sleeves(currentSoilIndx).KoNormallyConsolidated = 1 - Math.Sin(GeometryHelpers.ToRadians(P3.Sleeves(currentSoilIndx).FrictionAngle))
                            End If
                        Else
                            layer.Ko = Ko_nOCR(P3.Sleeves(currentSoilIndx), layer.OCR)
                            P3.Sleeves(currentSoilIndx).KoNormallyConsolidated = 1 - Math.Sin(GeometryHelpers.ToRadians(P3.Sleeves(currentSoilIndx).FrictionAngle))
                        End If

                        ' Elevations are rounded to two decimals before the offset below is
                        ' applied, so the shift preserves the rounded layer spacing.
                        layer.EL = Math.Round(layer.EL, 2)

                        newBoring.Layers.Add(layer)

                    End If
                Next

                ' A boring is kept only if at least one imported layer was added after index 0.
                ' Explorations whose layers all failed to resolve a soil produce no boring.
                If newBoring.Layers.Count > 1 Then
                    ' The offset moves the shallowest imported layer bottom onto the reference
                    ' elevation. With reference 0 and Layers(1).EL = 96.5, the offset is −96.5, so
                    ' a deeper layer at 92.0 becomes −4.5. The offset is captured before
                    ' ReturnBottomElevation is called.
                    Dim offset = referenceElevation - newBoring.Layers(1).EL
                    newBoring.ReturnBottomElevation(referenceElevation)
                    ' Only indices 1 and up are shifted, which keeps the spacing between layer
                    ' bottoms as logged.
                    For i As Integer = 1 To newBoring.Layers.Count - 1
                        newBoring.Layers(i).EL += offset
                    Next
                    ' Layer 0 is set after the shift to the boring's unshifted ground elevation,
                    ' so it does not follow the reference-elevation offset.
                    newBoring.Layers(0).EL = newBoring.Z
                    P3.Borings.Add(newBoring)
                End If


            Catch ex As Exception
                ' Failures are only written to the console. The caller is not told which
                ' explorations were skipped.
                Console.WriteLine($"Error creating boring for exploration {explorationGroup.Key}: {ex.Message}")
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Builds the soil lookup key as the trimmed USCS code (or the ASTM code if USCS is empty),
    ''' then an underscore and the description with spaces replaced by underscores, cut to 20
    ''' characters. For example, "CL" with "Stiff brown clay" gives "CL_Stiff_brown_clay". The key
    ''' returns "UNKNOWN" when there is no usable code or description.
    ''' </summary>
    Private Function CreateSoilKeyFromExplorationLayer(explorationLayer As FHWAExplorationSoilLayer) As String
        Dim soilCode As String = ""

        ' Use USCS code or ASTM code for primary classification
        If Not String.IsNullOrEmpty(explorationLayer.USCSCode) Then
            ' USCS takes precedence; ASTM is consulted only when the USCS field is null or empty.
            ' A whitespace-only USCS code trims to empty and does not fall through to ASTM.
            soilCode = explorationLayer.USCSCode.Trim()
        ElseIf Not String.IsNullOrEmpty(explorationLayer.ASTMCode) Then
            soilCode = explorationLayer.ASTMCode.Trim()
        End If

        ' Add description for uniqueness and clarity
        If Not String.IsNullOrEmpty(explorationLayer.LayerDescription) Then
            ' The separator is added only when a code is present. A description of only spaces
            ' still adds the underscore, for example "CL_".
            If Not String.IsNullOrEmpty(soilCode) Then soilCode &= "_"
            ' Only plain spaces are replaced, so tabs or other whitespace inside the description
            ' stay in the key. Because the text is cut to 20 characters, two descriptions that
            ' differ only after that point produce the same key and share one soil.
            Dim trimmedDescription As String = explorationLayer.LayerDescription.Trim().Replace(" ", "_")
            soilCode &= trimmedDescription.Substring(0, Math.Min(20, trimmedDescription.Length))
        End If

        ' Fallback if no code available
        If String.IsNullOrEmpty(soilCode) Then
            ' Every layer with no code and no description maps to this one key, so all such layers
            ' share a single soil.
            soilCode = "UNKNOWN"
        End If

        Return soilCode
    End Function

    ''' <summary>
    ''' Builds one soil in a fixed order: classifier or code mapping sets the type and base
    ''' properties, exploration-interpreted values override them, then stresses, analysis settings,
    ''' SPT/CPT correlations, unit-weight defaults and color. Any exception returns the project
    ''' default soil instead of a partly filled one.
    ''' </summary>
    Private Function CreateSoilFromExplorationLayerFixed(explorationLayer As FHWAExplorationSoilLayer, projectData As FHWAProjectData, gwtDepth As Double, ByRef P3 As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2

        Dim newSoil As New EarthPressure.SoilLayer2()

        Try

            ' Create soil key and basic properties
            newSoil.Name = CreateSoilKeyFromExplorationLayer(explorationLayer)
            newSoil.Description = explorationLayer.LayerDescription
            If newSoil.Description.StartsWith("Stiff gray clay with organic matter") Then
                Dim temp As String = newSoil.Name
            End If
            ' Determine soil type using description classifier if available
            Dim soilDescription As EarthPressure.SoilLayer2 = Nothing
            Dim soilTypeDetermined As Boolean = False

            If Not String.IsNullOrEmpty(explorationLayer.LayerDescription) Then
                Try
                    ' Calculate depth for description classifier from exploration layer
                    Dim depthForDescription As Double = 5.0  ' Default 5m
                    ' The classifier depth is half the depth to bottom, so a bottom at 8 m gives 4
                    ' m. A zero or negative depth, or a failed conversion, leaves the 5 m default;
                    ' there is no millimetre fallback here, unlike the stress calculation.
                    If explorationLayer.DepthToBottom > 0 Then
                        Dim convertedDepth = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                        explorationLayer.DepthToBottom, "tbl_ExplorationSoilLayerBoring", "dbl_KeyDepthToBottom")
                        If convertedDepth.HasValue Then
                            depthForDescription = convertedDepth.Value / 2.0  ' Use middle depth
                        End If
                    End If

                    ' Use description classifier from MOD_SoilsFromDescriptionDetailed
                    ' Extract primary soil type code from exploration layer if available
                    Dim iPrimaryInput As Integer = -1
                    ' −1 is passed when the layer has no primary description code, or when the
                    ' code is an empty string.
                    If explorationLayer.PrimarySoilDescriptionCode IsNot Nothing AndAlso explorationLayer.PrimarySoilDescriptionCode <> "" Then
                        iPrimaryInput = EarthPressure.SoilLayer2.ConvertPrimaryDescriptionToSoilType(
                            EarthPressure.SoilLayer2.GetSoilDescriptionPrimaryFromCode(explorationLayer.PrimarySoilDescriptionCode))
                    End If

                    ' The classifier receives the same groundwater depth later used for the stress
                    ' calculation, so its output can depend on whether this depth is below the
                    ' water table.
                    soilDescription = MOD_SoilsFromDescriptionDetailed.SoilDescriptionClassifier.CreateSoilFromDatasetDescription(
                    explorationLayer.LayerDescription, depthForDescription, gwtDepth, iPrimaryInput)

                    If soilDescription IsNot Nothing Then
                        ' Copy the soil type determination result
                        newSoil.SoilType = soilDescription.SoilType
                        newSoil.ColorCode = soilDescription.ColorCode
                        newSoil.FrictionAngle = soilDescription.FrictionAngle
                        newSoil.Cohesion = soilDescription.Cohesion
                        newSoil.UndrainedShearStrength = soilDescription.UndrainedShearStrength
                        newSoil.UnitWeightTotal = soilDescription.UnitWeightTotal
                        newSoil.UnitWeightDry = soilDescription.UnitWeightDry
                        newSoil.ElasticModulus = soilDescription.ElasticModulus
                        newSoil.PYmodel = soilDescription.PYmodel
                        newSoil.IsUndrained = soilDescription.IsUndrained
                        newSoil.IsDrained = soilDescription.IsDrained
                        newSoil.ModulusExponent = soilDescription.ModulusExponent
                        ' The reference pressure is fixed at 100 rather than copied from the
                        ' classifier result.
                        newSoil.Pref = 100.0
                        newSoil.FRpeak = soilDescription.FRpeak
                        newSoil.ConstantVolumeFrictionAngle = soilDescription.ConstantVolumeFrictionAngle
                        newSoil.NormalisedOcr = soilDescription.NormalisedOcr
                        newSoil.kReese = soilDescription.kReese
                        newSoil.e50 = soilDescription.e50
                        newSoil.OCR = soilDescription.OCR
                        newSoil.KoNormallyConsolidated = newSoil.KoNormallyConsolidated
                        ' This flag is set only when the classifier returned a soil. A null result
                        ' or a classifier exception falls through to the code mapping below.
                        soilTypeDetermined = True
                        Console.WriteLine($"Used description classifier for exploration soil: {newSoil.Name} -> Type: {newSoil.SoilType}")
                    End If

                Catch ex As Exception
                    Console.WriteLine($"Error using description classifier: {ex.Message}")
                End Try
            End If

            ' Fallback to code mapping if description classifier didn't work
            If Not soilTypeDetermined Then
                ' The code-mapping path sets only SoilType and ColorCode. Strength and stiffness
                ' then come solely from the exploration values, correlations and defaults that
                ' follow.
                MapUSCSCodeToSoilType(newSoil, explorationLayer.USCSCode, explorationLayer.PrimarySoilDescriptionCode)
                Console.WriteLine($"Used code mapping for exploration soil: {newSoil.Name} -> Type: {newSoil.SoilType}")
            End If

            ' Apply properties from exploration layer data
            ApplyExplorationPropertiesToSoilFixed(newSoil, explorationLayer, P3)

            ' Exploration values may have replaced the classifier's undrained strength. For a
            ' classifier type of 1, the classifier value is restored when it exceeds twice the
            ' current one: classifier 60 against exploration 25 gives 60 > 50, so 60 is kept. The
            ' drained branch sets Su to 0, so any positive classifier Su is restored after it.
            If soilDescription IsNot Nothing AndAlso soilDescription.SoilType = 1 Then
                If soilDescription.UndrainedShearStrength > 2 * newSoil.UndrainedShearStrength Then
                    newSoil.UndrainedShearStrength = soilDescription.UndrainedShearStrength
                End If
            End If

            ' Calculate stress-dependent properties using exploration depth
            CalculateStressDependentPropertiesFromExplorationFixed(newSoil, explorationLayer, gwtDepth)

            ' Set analysis parameters
            SetAnalysisParameters(newSoil)

            ' Apply SPT/CPT correlations to EarthPressure.SoilLayer2 (not SoilProperties)
            ApplySPTCPTCorrelations(newSoil, projectData)

            ' Ensure valid unit weight
            EnsureValidUnitWeight(newSoil)

            ' Set color
            newSoil.Color = GetSoilTypeColor(newSoil.SoilType)

            ' Stresses are computed before EnsureValidUnitWeight runs, so they use the unit weight
            ' present after the exploration overrides. That value has already been defaulted there
            ' if it was not positive.
            Return newSoil

        Catch ex As Exception
            Console.WriteLine($"Error creating soil {newSoil.Name}: {ex.Message}")
            ' The soil's name is logged, but the returned default soil does not carry this layer's
            ' key.
            Return CreateDefaultSoil(P3)
        End Try
    End Function

    ''' <summary>
    ''' Builds a key like CreateSoilKeyFromExplorationLayer but from a USCS code only, with no ASTM
    ''' fallback. The 20-character cut is applied before underscores replace spaces, which gives the
    ''' same length either way.
    ''' </summary>
    Private Function CreateSoilKey(uscsCode As String, description As String) As String
        Dim soilCode As String = ""

        ' Use USCS code for primary classification
        If Not String.IsNullOrEmpty(uscsCode) Then
            soilCode = uscsCode.Trim()
        End If

        ' Add description for uniqueness and clarity
        If Not String.IsNullOrEmpty(description) Then
            If Not String.IsNullOrEmpty(soilCode) Then soilCode &= "_"
            Dim words As String = description.Trim()
            soilCode &= words.Substring(0, Math.Min(20, words.Length)).Replace(" ", "_")
        End If

        ' Fallback if no code available
        If String.IsNullOrEmpty(soilCode) Then
            soilCode = "UNKNOWN"
        End If

        Return soilCode
    End Function
    ''' <summary>
    ''' Stores total and effective vertical stress at half the layer's depth to bottom, modifying
    ''' the soil passed in. Keys are shared, so the values reflect the first layer that created the
    ''' soil.
    ''' </summary>
    Public Sub CalculateStressDependentPropertiesFromExplorationFixed(ByRef soil As EarthPressure.SoilLayer2, explorationLayer As FHWAExplorationSoilLayer, gwtDepth As Double)
        ' Use useful depth from exploration layer data (not layer thickness)
        Dim explorationDepth As Double = 5.0  ' Default depth 5m if no layered data
        ' Depths that are zero or negative keep the 5 m default.
        If explorationLayer.DepthToBottom > 0 Then
            ' Use depth to bottom from exploration layer (should be absolute depth in FHWA)
            Dim convertedDepth = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                explorationLayer.DepthToBottom, "tbl_ExplorationSoilLayerBoring", "dbl_KeyDepthToBottom")
            ' Unlike the classifier depth, a failed conversion here falls back to assuming
            ' millimetres.
            If convertedDepth.HasValue Then
                explorationDepth = convertedDepth.Value / 2.0 ' Use mid-depth for influence
                Console.WriteLine($"Converted exploration depth: {explorationLayer.DepthToBottom} -> {convertedDepth.Value} m")
            Else
                ' Manual conversion if unit converter fails: mm to m and halve for mid-depth
                explorationDepth = (explorationLayer.DepthToBottom / 1000.0) / 2.0
                ' The logged value is doubled back to the full depth to bottom.
                Console.WriteLine($"Manual conversion exploration depth: {explorationLayer.DepthToBottom} mm -> {explorationDepth * 2.0} m")
            End If
        End If

        ' Calculate stress-dependent properties using mid-depth of exploration layer
        Dim sigmaV As Double = soil.UnitWeightTotal * explorationDepth
        ' Pore pressure uses 10 kN/m³ for water below gwtDepth and is zero above it. With γ = 18,
        ' a 10 m bottom (z = 5) and gwtDepth = 2, σv = 90, u = 30 and σ'v = 60.
        Dim avGw As Double = 10 * Math.Max(0, explorationDepth - gwtDepth)
        Dim avV As Double = sigmaV - avGw

        ' The unit weight is applied uniformly from the surface down, so overlying layers of
        ' different weight are not accounted for.
        soil.SVtot = sigmaV
        soil.SVeff = avV

    End Sub

    ''' <summary>
    ''' Sets SoilType and ColorCode from the FHWA primary description code first, then the USCS
    ''' code. An empty USCS code with no usable primary code gives type 1 and color 0.
    ''' </summary>
    Private Sub MapUSCSCodeToSoilType(ByRef targetSoil As EarthPressure.SoilLayer2, uscsCode As String, Optional primaryDescCode As String = "")
        ' First try FHWA primary description code if available and non-empty
        If Not String.IsNullOrEmpty(primaryDescCode) Then
            ' The primary code is trimmed here, while the classifier path passes it untrimmed.
            Dim convertedType As Integer = EarthPressure.SoilLayer2.ConvertPrimaryDescriptionToSoilType(EarthPressure.SoilLayer2.GetSoilDescriptionPrimaryFromCode(primaryDescCode.Trim()))
            ' A negative result means the primary code could not be converted, so control falls
            ' through to the USCS mapping.
            If convertedType >= 0 Then
                targetSoil.SoilType = convertedType

                ' Also try to convert USCS code for ASTM code if available
                If Not String.IsNullOrEmpty(uscsCode) Then
                    ' MapUSCSToASTMCode also assigns SoilType, so when a USCS code is present its
                    ' mapped type replaces convertedType. The primary-code type survives only when
                    ' USCS is empty, yet the log line still reports convertedType.
                    MapUSCSToASTMCode(targetSoil, uscsCode.Trim().ToUpper())
                End If
                Console.WriteLine($"Mapped soil using FHWA primary code '{primaryDescCode}' to soil type {convertedType}")
                Exit Sub
            End If
        End If

        ' Fallback to USCS mapping if no valid primary code or conversion failed
        If String.IsNullOrEmpty(uscsCode) Then
            ' Reached with a missing USCS code when there was no primary code or its conversion
            ' failed.
            targetSoil.SoilType = 1 ' Default
            targetSoil.ColorCode = 0
            Exit Sub
        End If

        Dim code As String = uscsCode.Trim().ToUpper()

        MapUSCSToASTMCode(targetSoil, code)
    End Sub
    ''' <summary>
    ''' The code must already be trimmed and upper-cased, since matching is exact. Clays CH and CL
    ''' map to type 1, silts, organics and peat to 2, sands to 0, gravels to 3 and ROCK to 5. Each
    ''' case also sets a fixed ColorCode.
    ''' </summary>
    Private Sub MapUSCSToASTMCode(ByRef targetSoil As EarthPressure.SoilLayer2, code As String)
        ' Map USCS codes to DeepFND soil types and ASTM codes
        Select Case code
            Case "CH" ' Fat clay
                targetSoil.ColorCode = 1
                targetSoil.SoilType = 1
            Case "CL" ' Lean clay
                targetSoil.ColorCode = 8
                targetSoil.SoilType = 1
            Case "MH" ' Elastic silt
                targetSoil.ColorCode = 31
                targetSoil.SoilType = 2
            Case "ML" ' Silt
                targetSoil.ColorCode = 38
                targetSoil.SoilType = 2
            Case "SW" ' Well-graded sand
                targetSoil.ColorCode = 61
                targetSoil.SoilType = 0
            Case "SP" ' Poorly graded sand
                targetSoil.ColorCode = 55 ' SP code
                targetSoil.SoilType = 0
            Case "SM" ' Silty sand
                targetSoil.ColorCode = 53 ' SM code
                targetSoil.SoilType = 0
            Case "SC" ' Clayey sand
                targetSoil.ColorCode = 51 ' SC code
                targetSoil.SoilType = 0
            Case "GW" ' Well-graded gravel
                targetSoil.ColorCode = 25 ' GW code
                targetSoil.SoilType = 3
            Case "GP" ' Poorly graded gravel
                targetSoil.ColorCode = 19 ' GP code
                targetSoil.SoilType = 3
            Case "GM" ' Silty gravel
                targetSoil.ColorCode = 17 ' GM code
                targetSoil.SoilType = 3
            Case "GC" ' Clayey gravel
                targetSoil.ColorCode = 15 ' GC code
                targetSoil.SoilType = 3
            Case "OL", "OH", "OL/OH" ' Organic soils
                targetSoil.ColorCode = 45
                targetSoil.SoilType = 2
            Case "PT" ' Peat
                targetSoil.ColorCode = 45 ' Organic silt/clay
                targetSoil.SoilType = 2
            ' ROCK sets only the type; ColorCode keeps whatever value it had before.
            Case "ROCK"
                targetSoil.SoilType = 5
            Case Else
                ' Try to map compound codes (e.g., "SM-SC")
                If code.Contains("-") Then
                    ' Compound codes are resolved by their first part, so "SM-SC" is treated as
                    ' "SM". A leading dash leaves an empty first part, which hits the default type
                    ' 1.
                    Dim primaryCode As String = code.Split("-"c)(0)
                    MapUSCSToASTMCode(targetSoil, primaryCode)
                Else
                    ' Codes with other separators, such as a slash (apart from "OL/OH"), land here
                    ' as type 1 with color 0.
                    targetSoil.SoilType = 1 ' Default
                    targetSoil.ColorCode = 0
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Fills unit weights only when the total is not positive, choosing per soil type: for example
    ''' type 1 gets 19/17 and type 5 gets 24/24, with 18/16 for any unlisted type. An existing
    ''' positive total is never changed.
    ''' </summary>
    Private Sub EnsureValidUnitWeight(ByRef targetSoil As EarthPressure.SoilLayer2)
        ' Ensure we have valid unit weights
        If targetSoil.UnitWeightTotal <= 0 Then
            ' Set default values based on soil type
            Select Case targetSoil.SoilType
                Case 1
                    targetSoil.UnitWeightTotal = 19.0
                    targetSoil.UnitWeightDry = 17.0
                Case 0
                    targetSoil.UnitWeightTotal = 18.0
                    targetSoil.UnitWeightDry = 16.0
                Case 2
                    targetSoil.UnitWeightTotal = 17.0
                    targetSoil.UnitWeightDry = 15.0
                Case 3
                    targetSoil.UnitWeightTotal = 20.0
                    targetSoil.UnitWeightDry = 18.0
                Case 5
                    targetSoil.UnitWeightTotal = 24.0
                    targetSoil.UnitWeightDry = 24.0
                Case 4
                    targetSoil.UnitWeightTotal = 16.0
                    targetSoil.UnitWeightDry = 14.0
                Case Else
                    targetSoil.UnitWeightTotal = 18.0
                    targetSoil.UnitWeightDry = 16.0
            End Select

            Console.WriteLine($"Set default unit weights for soil {targetSoil.Name}: gt={targetSoil.UnitWeightTotal} kN/m³, gd={targetSoil.UnitWeightDry} kN/m³")
        End If

        ' Ensure dry weight is set if not already
        If targetSoil.UnitWeightDry <= 0 AndAlso targetSoil.UnitWeightTotal > 0 Then
            ' A positive total with a missing dry weight gets total − 2, so 19 becomes 17.
            targetSoil.UnitWeightDry = targetSoil.UnitWeightTotal - 2.0  ' Conservative estimate
        End If
    End Sub

    ''' <summary>
    ''' Applies properties from a deep-foundation soil record to an existing soil. SoilType must
    ''' already be set, because it decides whether cohesion is read as undrained strength (types 1
    ''' and 2) or as effective cohesion.
    ''' </summary>
    Private Sub ApplyFHWAPropertiesToSoilFixed(ByRef s As EarthPressure.SoilLayer2, fhwaSoil As FHWASoilLayer, ByRef P3 As CountryLookup.ProjectModel)
        ' Unit weight with proper conversion
        If fhwaSoil.UnitWeight IsNot Nothing Then
            Dim convertedUnitWeight = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
            fhwaSoil.UnitWeight, "tbl_DeepFoundationSoilLayer", "dbl_UnitWeightInterpreted")
            ' Dry unit weight is always taken as the converted total minus 2, replacing any
            ' earlier dry value.
            If convertedUnitWeight.HasValue AndAlso convertedUnitWeight.Value > 0 Then
                s.UnitWeightTotal = convertedUnitWeight.Value
                s.UnitWeightDry = convertedUnitWeight.Value - 2 ' Conservative dry weight estimate
                Console.WriteLine($"Converted unit weight: {fhwaSoil.UnitWeight} -> {convertedUnitWeight.Value} kN/m³")
            End If
        End If

        ' Friction angle (already in degrees)
        If fhwaSoil.FrictionAngle IsNot Nothing Then
            s.FrictionAngle = fhwaSoil.FrictionAngle.Value
            ' One friction angle fills the peak and constant-volume angles as well.
            s.FRpeak = s.FrictionAngle ' Most FHWA data is peak values
            s.ConstantVolumeFrictionAngle = s.FrictionAngle  ' NC soils, peak friction angle is approximata
        End If

        ' Cohesion with proper conversion
        If fhwaSoil.Cohesion IsNot Nothing Then
            Dim convertedCohesion = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
                    fhwaSoil.Cohesion, "tbl_DeepFoundationSoilLayer", "dbl_CohesionInterpreted")
            If convertedCohesion.HasValue AndAlso convertedCohesion.Value > 0 Then
                If s.SoilType = 1 OrElse s.SoilType = 2 Then
                    ' Apply Pa to kPa conversion for undrained shear strength
                    If convertedCohesion.Value > 1000 Then  ' Likely in Pa
                        ' Values over 1000 are divided by 1000 to give kPa, so 50000 becomes 50. A
                        ' value of exactly 1000 or less is used as is.
                        s.UndrainedShearStrength = convertedCohesion.Value / 1000.0
                        Console.WriteLine($"Converted undrained shear strength (Su): {fhwaSoil.Cohesion} Pa -> {s.UndrainedShearStrength} kPa (Pa to kPa conversion)")
                    Else  ' Already in kPa
                        s.UndrainedShearStrength = convertedCohesion.Value
                        Console.WriteLine($"Used undrained shear strength (Su): {fhwaSoil.Cohesion} -> {s.UndrainedShearStrength} kPa (already in kPa)")
                    End If
                    s.IsUndrained = True
                    s.IsDrained = False
                    s.Cohesion = 0
                    ' With a positive friction angle, cohesion is set equal to Su and both the
                    ' drained and undrained flags end up true. Otherwise cohesion stays 0 and only
                    ' the undrained flag is set.
                    If Not fhwaSoil.FrictionAngle Is Nothing Then
                        If fhwaSoil.FrictionAngle > 0 Then
                            s.Cohesion = s.UndrainedShearStrength
                            s.IsDrained = True
                            Console.WriteLine($"Using total stress parameters: c = {s.Cohesion} kPa, φ = {s.FrictionAngle}°")
                        End If
                    End If

                Else
                    ' Drained: treat as effective cohesion (c')
                    s.Cohesion = convertedCohesion.Value
                    ' The drained branch clears Su, which is why the caller can later restore a
                    ' classifier Su above zero.
                    s.IsDrained = True
                    s.IsUndrained = False
                    s.UndrainedShearStrength = 0
                    Console.WriteLine($"Converted effective cohesion (c'): {fhwaSoil.Cohesion} Pa -> {convertedCohesion.Value} kPa")
                End If
            End If
        End If

        ' Set defaults if nothing worked
        If s.UnitWeightTotal <= 0 Then SetDefaultSoilProperties(s, P3)
    End Sub
    ''' <summary>
    ''' Overrides the classifier or code-mapped values with interpreted exploration values where
    ''' present, then runs geotechnical correlations and project defaults. A null or non-positive
    ''' interpreted value leaves the earlier value in place.
    ''' </summary>
    Private Sub ApplyExplorationPropertiesToSoilFixed(ByRef s As EarthPressure.SoilLayer2, explorationLayer As FHWAExplorationSoilLayer, ByRef P3 As CountryLookup.ProjectModel)
        ' Priority 1: Use interpreted values from exploration layers
        If explorationLayer.UnitWeightInterpreted IsNot Nothing Then
            Dim convertedUnitWeight = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
            explorationLayer.UnitWeightInterpreted, "tbl_ExplorationSoilLayerBoring", "dbl_UnitWeightInterpreted")
            ' A converted unit weight of zero or less is ignored, leaving the classifier value or
            ' a later default.
            If convertedUnitWeight.HasValue AndAlso convertedUnitWeight.Value > 0 Then
                s.UnitWeightTotal = convertedUnitWeight.Value
                s.UnitWeightDry = convertedUnitWeight.Value - 2 ' Conservative dry weight estimate
                Console.WriteLine($"Converted exploration unit weight: {explorationLayer.UnitWeightInterpreted} -> {convertedUnitWeight.Value} kN/m³")
            End If
        End If

        ' Shear strength parameters from exploration interpretation
        If explorationLayer.FrictionAngleInterpreted IsNot Nothing Then
            s.FrictionAngle = explorationLayer.FrictionAngleInterpreted.Value
            s.FRpeak = s.FrictionAngle ' Most FHWA data is peak values
            s.ConstantVolumeFrictionAngle = s.FrictionAngle
        End If

        If explorationLayer.CohesionInterpreted IsNot Nothing Then
            Dim convertedCohesion = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
            explorationLayer.CohesionInterpreted, "tbl_ExplorationSoilLayerBoring", "dbl_CohesionInterpreted")
            If convertedCohesion.HasValue AndAlso convertedCohesion.Value > 0 Then
                ' Whether cohesion is read as Su or as c' is decided by DetermineIfClayeyMaterial,
                ' not by SoilType as in ApplyFHWAPropertiesToSoilFixed.
                If DetermineIfClayeyMaterial(s, explorationLayer) Then
                    ' Apply Pa to kPa conversion for undrained shear strength
                    If convertedCohesion.Value > 1000 Then  ' Likely in Pa
                        ' As in the deep-foundation path, values over 1000 are treated as Pa and
                        ' divided by 1000. A value of 800 is therefore kept as 800 kPa.
                        s.UndrainedShearStrength = convertedCohesion.Value / 1000.0
                        Console.WriteLine($"Converted exploration undrained shear strength (Su): {explorationLayer.CohesionInterpreted} Pa -> {s.UndrainedShearStrength} kPa (Pa to kPa conversion)")
                    Else  ' Already in kPa
                        s.UndrainedShearStrength = convertedCohesion.Value
                        Console.WriteLine($"Used exploration undrained shear strength (Su): {explorationLayer.CohesionInterpreted} -> {s.UndrainedShearStrength} kPa (already in kPa)")
                    End If
                    s.IsUndrained = True
                    s.IsDrained = False
                    s.Cohesion = 0
                    ' A positive interpreted friction angle switches to total-stress parameters: c
                    ' = Su, with both drainage flags set.
                    If Not explorationLayer.FrictionAngleInterpreted Is Nothing Then
                        If explorationLayer.FrictionAngleInterpreted > 0 Then
                            s.Cohesion = s.UndrainedShearStrength
                            s.IsDrained = True
                            Console.WriteLine($"Using total stress parameters: c = {s.Cohesion} kPa, φ = {s.FrictionAngle}°")
                        End If
                    End If
                Else
                    ' Drained: treat as effective cohesion (c')
                    s.Cohesion = convertedCohesion.Value
                    s.IsDrained = True
                    s.IsUndrained = False
                    s.UndrainedShearStrength = 0
                    Console.WriteLine($"Converted exploration effective cohesion (c'): {explorationLayer.CohesionInterpreted} Pa -> {convertedCohesion.Value} kPa")
                End If
            End If
        End If

        ' Young's Modulus from exploration interpretation
        If explorationLayer.YoungsModulusInterpreted IsNot Nothing Then
            Dim convertedModulus = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(
            explorationLayer.YoungsModulusInterpreted, "tbl_ExplorationSoilLayerBoring", "dbl_YoungsModulusInterpreted")
            If convertedModulus.HasValue AndAlso convertedModulus.Value > 0 Then
                ' The converted value is multiplied by 1000, so 25 becomes 25000. This assumes the
                ' converter returns MPa and ElasticModulus is in kPa.
                s.ElasticModulus = convertedModulus.Value * 1000 ' Convert to kPa
                Console.WriteLine($"Converted Young's modulus: {explorationLayer.YoungsModulusInterpreted} -> {convertedModulus.Value} MPa")
            End If
        End If

        ' NSPT from exploration interpretation
        If explorationLayer.BlowCountInterpreted IsNot Nothing Then
            ' The interpreted blow count is copied to both nSPT and N60 with no energy correction.
            s.nSPT = explorationLayer.BlowCountInterpreted
            s.N60 = explorationLayer.BlowCountInterpreted ' Assume N60 = N if not corrected
        End If

        ' Apply geotechnical correlations based on soil classification
        ApplyGeotechnicalCorrelations(s, explorationLayer)

        ' Set defaults if nothing worked
        If s.UnitWeightTotal <= 0 Then SetDefaultSoilProperties(s, P3)
    End Sub

End Module
