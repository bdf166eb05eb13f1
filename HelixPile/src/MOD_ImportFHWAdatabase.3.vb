Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Color

Partial Module MOD_ImportFHWAdatabase

#Region "Quality Detection and Validation"

    ''' <summary>
    ''' Determines if a soil layer contains clayey material based on FHWA soil properties
    ''' </summary>
    ''' <param name="s">Soil object to evaluate</param>
    ''' <param name="explorationLayer">FHWA soil layer data</param>
    ''' <returns>True if material is classified as clay/clayey silt</returns>
    Private Function DetermineIfClayeyMaterial(ByVal s As EarthPressure.SoilLayer2,
                                               explorationLayer As FHWAExplorationSoilLayer) As Boolean

        ' Method 1: Check USCS code (highest priority)
        If Not String.IsNullOrEmpty(explorationLayer.USCSCode) Then
            ' Codes are upper-cased and trimmed so the prefix tests are case-insensitive.
            Dim uscs As String = explorationLayer.USCSCode.ToUpper.Trim()
            ' The clay tests run first, so any code starting with one of these prefixes or
            ' containing CLAY returns True before the sand and gravel tests. Codes matching
            ' neither list fall through to the checks below.
            If uscs.StartsWith("CH") OrElse uscs.StartsWith("CL") OrElse uscs.Contains("CLAY") OrElse
               uscs.StartsWith("OL") OrElse uscs.StartsWith("OH") Then
                Return True  ' Organic or fat clay/silt
            ElseIf uscs.StartsWith("SW") OrElse uscs.StartsWith("SP") OrElse uscs.StartsWith("GW") OrElse uscs.StartsWith("GP") Then
                Return False  ' Clean sand or gravel
            End If
        End If

        ' Method 2: Check soil type if already determined
        If s.SoilType = EarthPressure.SoilLayer2.soilUSCS.soilCL Or s.SoilType = EarthPressure.SoilLayer2.soilUSCS.soilML Then
            ' This is reached only when the USCS code is empty or matched neither list.
            Return True
        End If

        ' Method 3: Check plasticity index if available  
        If explorationLayer.PIInterpreted.HasValue Then
            ' The PI must be strictly above 4, so a PI of exactly 4 falls through.
            If explorationLayer.PIInterpreted.Value > 4 Then
                Return True  ' Plastic material
            End If
        End If

        ' Method 4: Check layer description for clay keywords
        If Not String.IsNullOrEmpty(explorationLayer.LayerDescription) Then
            ' The description is lower-cased so the keyword match is case-insensitive.
            Dim desc As String = explorationLayer.LayerDescription.ToLower
            If desc.Contains("clay") OrElse desc.Contains("clayey") OrElse
               desc.Contains("plastic") OrElse desc.Contains("fat") OrElse
               desc.Contains("lean") Then
                Return True
            End If
        End If

        ' Default: assume non-clayey if uncertain
        Return False

    End Function

    ''' <summary>
    ''' Applies geotechnical correlations to estimate missing soil parameters
    ''' </summary>
    ''' <param name="s">Soil object to update</param>
    ''' <param name="explorationLayer">FHWA layer data with test results</param>
    Private Sub ApplyGeotechnicalCorrelations(ByRef s As EarthPressure.SoilLayer2,
                                              explorationLayer As FHWAExplorationSoilLayer)

        ' Any exception is logged and swallowed, leaving s with whatever was set before the
        ' failure.
        Try
            ' If we have SPT data, apply SPT correlations first
            If explorationLayer.BlowCountInterpreted IsNot Nothing Then
                ' Zero or negative blow counts skip the correlations here.
                If explorationLayer.BlowCountInterpreted.Value > 0 Then
                    ' This runs before the clay flags and the Su check below. An Su set here makes
                    ' the later Su <= 0 branch skip.
                    ApplySPTCorrelationsToSoil(s, explorationLayer.BlowCountInterpreted.Value)
                End If
            End If

            ' Clays are analysed as undrained
            If s.SoilType = EarthPressure.SoilLayer2.soilUSCS.soilCL Then
                s.IsDrained = False
                s.IsUndrained = True
            End If

            ' Estimate undrained shear strength from blow count if available
            If s.IsUndrained AndAlso s.UndrainedShearStrength <= 0 AndAlso explorationLayer.BlowCountInterpreted IsNot Nothing Then
                ' Rough correlation: Su (kPa) ≈ N * 6 to 10 for clays
                s.UndrainedShearStrength = Math.Max(10, explorationLayer.BlowCountInterpreted.Value * 6)
                Console.WriteLine($"Estimated Su from SPT: {s.UndrainedShearStrength} kPa (N = {explorationLayer.BlowCountInterpreted.Value})")
            End If

            ' For SW and GW with a positive N, FR was already set above. So this branch fills FR
            ' only when N is zero or less, and Max(1, N) then gives 28 degrees.
            If s.IsDrained AndAlso s.FrictionAngle <= 0 AndAlso explorationLayer.BlowCountInterpreted IsNot Nothing Then

                ' Use SPT correlation for friction angle
                If s.SoilType = EarthPressure.SoilLayer2.soilUSCS.soilSW OrElse s.SoilType = EarthPressure.SoilLayer2.soilUSCS.soilGW Then
                    ' Rough correlation: φ (degrees) ≈ 28 + 15*log10(N) for sands
                    s.FrictionAngle = Math.Max(28, Math.Min(45, 28 + 15 * Math.Log10(Math.Max(1, explorationLayer.BlowCountInterpreted.Value))))
                    s.FRpeak = s.FrictionAngle
                    s.ConstantVolumeFrictionAngle = s.FrictionAngle
                    Console.WriteLine($"Estimated friction angle from SPT: {s.FrictionAngle}° (N = {explorationLayer.BlowCountInterpreted.Value})")
                End If

            End If

        Catch ex As Exception
            Console.WriteLine($"Error applying correlations: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Applies SPT correlations immediately when SPT value is known
    ''' </summary>
    ''' <param name="s">Soil object to update</param>
    ''' <param name="sptValue">SPT blow count value</param>
    Private Sub ApplySPTCorrelationsToSoil(ByRef s As EarthPressure.SoilLayer2, sptValue As Integer)

        Try
            Select Case s.SoilType
                Case EarthPressure.SoilLayer2.soilUSCS.soilSW, EarthPressure.SoilLayer2.soilUSCS.soilGW
                    ' Sands and gravels: friction angle from SPT
                    If s.FrictionAngle <= 0 Then
                        ' For example, N 10 gives 43 degrees. N of 1 or less gives 28, and N of 14
                        ' or more reaches the 45 cap.
                        s.FrictionAngle = Math.Max(28, Math.Min(45, 28 + 15 * Math.Log10(Math.Max(1, sptValue))))
                        s.FRpeak = s.FrictionAngle
                        s.ConstantVolumeFrictionAngle = s.FrictionAngle
                    End If

                    ' Relative density is sqrt(N/20)*100. For example, N 5 gives 50. Density is
                    ' loose below 35 (N 2 or less) and dense above 85 (N 15 or more).
                    Dim dr = Math.Sqrt(sptValue / 20.0) * 100 ' Approximate relative density
                    dr = Math.Max(0, Math.Min(100, dr))

                    ' Adjust friction angle based on relative density
                    If dr < 35 Then ' Loose sand
                        ' When FR was computed above, a loose N gives at most 32.5, so the result
                        ' floors at 28.
                        s.FrictionAngle = Math.Max(s.FrictionAngle - 5, 28)
                    ElseIf dr > 85 Then ' Dense sand
                        ' When FR was computed just above, a dense N already gives 45, so this
                        ' only changes an FR set before this call.
                        s.FrictionAngle = Math.Min(s.FrictionAngle + 5, 45)
                    End If

                Case EarthPressure.SoilLayer2.soilUSCS.soilCL
                    ' Clays: SPT to undrained shear strength
                    If s.UndrainedShearStrength <= 0 Then
                        ' For example, N 1 gives the 10 floor and N 5 gives 30.
                        s.UndrainedShearStrength = Math.Max(10, sptValue * 6) ' Conservative correlation
                    End If

                    ' Adjust consistency based on blow count
                    If s.UndrainedShearStrength < 25 Then ' Soft clay
                        s.IsUndrained = True
                    ElseIf s.UndrainedShearStrength > 200 AndAlso s.FrictionAngle > 0 Then ' Stiff/hard clay might be drained
                        s.IsDrained = True
                    End If

                Case EarthPressure.SoilLayer2.soilUSCS.soilML
                    ' Silty soils: Mixed correlations
                    If s.UndrainedShearStrength <= 0 AndAlso s.Cohesion <= 0 Then
                        ' Assume some cohesion from silt
                        s.Cohesion = Math.Max(5, sptValue * 2)
                    End If

                    ' Friction angle for silty soils
                    If s.FrictionAngle <= 0 Then
                        ' For example, N 10 gives 33 degrees; N of 18 or more reaches the 35 cap.
                        s.FrictionAngle = Math.Max(25, Math.Min(35, 25 + 8 * Math.Log10(Math.Max(1, sptValue))))
                    End If
            End Select

        Catch ex As Exception
            Console.WriteLine($"Error in SPT correlations: {ex.Message}")
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Any unit pair not matched below returns the input unchanged.
    ''' </summary>
    Private Function ConvertUnitWeight(ByVal value As Double, ByVal fromSystem As Integer, ByVal toSystem As Integer) As Double

        ' Convert from lb/ft³ to kN/m³ (US to SI)
        ' Convert from kN/m³ to lb/ft³ (SI to US)

        Select Case fromSystem
            Case eUnitSystem.eUS
                Select Case toSystem
                    Case eUnitSystem.eUS
                        Return value ' No conversion needed
                    Case eUnitSystem.eSI
                        ' For example, 100 lb/ft³ gives 15.7 kN/m³.
                        Return value * 0.157  ' Convert to kN/m³
                End Select
            Case eUnitSystem.eSI
                Select Case toSystem
                    Case eUnitSystem.eUS
                        Return value * 0.06242796  ' Convert to lb/ft³
                    Case eUnitSystem.eSI
                        Return value  ' No conversion needed
                End Select
        End Select

        Return value  ' Fallback

    End Function

#Region "Soil Property Calculation Methods"

    ''' <summary>
    ''' Sets default soil properties based on soil type when data is missing
    ''' </summary>
    ''' <param name="s">Soil object to update</param>
    ''' <param name="P3">Project data for unit system reference</param>
    Private Sub SetDefaultSoilProperties(ByRef s As EarthPressure.SoilLayer2, ByRef P3 As CountryLookup.ProjectModel)

        ' Strength and modulus are filled only when exactly 0, so negative values are kept.
        ' PYmodel, m and the drainage flags are always overwritten for the listed types.
        Select Case s.SoilType
            Case EarthPressure.SoilLayer2.soilUSCS.soilCL  ' Clay
                If s.FrictionAngle = 0 Then s.FrictionAngle = 25.0  ' Default friction angle for clay
                ' 2 is used only when gt exceeds 160, otherwise 0.
                If s.Cohesion = 0 Then s.Cohesion = If((s.UnitWeightTotal * 0.1) > 16, 2, 0)  ' Some cohesion for clay
                ' 100 is used when gt exceeds 20, otherwise 50.
                If s.UndrainedShearStrength = 0 Then s.UndrainedShearStrength = If((s.UnitWeightTotal * 0.8) > 16, 100.0, 50.0)  ' Default undrained strength
                If s.ElasticModulus = 0 Then s.ElasticModulus = If(P3.GeneralInfo.UnitSystem = eUnitSystem.eUS, 25000, 170000) ' Default modulus
                s.PYmodel = EarthPressure.SoilLayer2.soilPY.PySimple1
                s.IsUndrained = True
                s.e50 = 0.02
                s.ModulusExponent = 0.8  ' cohesive soil

            Case EarthPressure.SoilLayer2.soilUSCS.soilSW  ' Sand
                If s.FrictionAngle = 0 Then s.FrictionAngle = 32.0  ' Default friction angle for sand
                If s.Cohesion = 0 Then s.Cohesion = 0.0  ' No cohesion for sand
                If s.ElasticModulus = 0 Then s.ElasticModulus = If(P3.GeneralInfo.UnitSystem = eUnitSystem.eUS, 30000, 200000) ' Default modulus
                s.PYmodel = EarthPressure.SoilLayer2.soilPY.PyReese_Matlock1  ' Sand methods
                s.IsDrained = True
                s.ModulusExponent = 0.5 ' cohesionless soil
                s.kReese = 1e4 ' kN/m3

            Case EarthPressure.SoilLayer2.soilUSCS.soilML  ' Silt
                If s.FrictionAngle = 0 Then s.FrictionAngle = 26.0  ' Default friction angle for silt
                ' Silt cohesion is always zeroed, even when it was already set.
                s.Cohesion = 0.0  ' No cohesion for silt
                If s.ElasticModulus = 0 Then s.ElasticModulus = If(P3.GeneralInfo.UnitSystem = eUnitSystem.eUS, 20000, 140000) ' Default modulus
                s.PYmodel = EarthPressure.SoilLayer2.soilPY.PyReese_Matlock2
                s.ModulusExponent = 0.7
                s.kReese = 8000

            Case EarthPressure.SoilLayer2.soilUSCS.soilGW  ' Gravel
                If s.FrictionAngle = 0 Then s.FrictionAngle = 38.0  ' Default friction angle for gravel
                If s.Cohesion = 0 Then s.Cohesion = 0.0  ' No cohesion for gravel
                If s.ElasticModulus = 0 Then s.ElasticModulus = If(P3.GeneralInfo.UnitSystem = eUnitSystem.eUS, 40000, 275000)
                s.PYmodel = EarthPressure.SoilLayer2.soilPY.PyReese_Matlock1  ' Sand methods
                s.IsDrained = True
                s.ModulusExponent = 0.5 ' cohesionless soil
                s.kReese = 2.5e4 ' kN/m3

            Case EarthPressure.SoilLayer2.soilUSCS.soilBR  ' Rock
                If s.FrictionAngle = 0 Then s.FrictionAngle = 45.0  ' Default friction angle for rock
                If s.Cohesion = 0 Then s.Cohesion = If(P3.GeneralInfo.UnitSystem = eUnitSystem.eUS, 500, 3500)
                If s.ElasticModulus = 0 Then s.ElasticModulus = If(P3.GeneralInfo.UnitSystem = eUnitSystem.eUS, 500000, 3500000)
                s.PYmodel = EarthPressure.SoilLayer2.soilPY.PyAbuHejleh  ' Soft or highly weathered rock
                ' This runs after the C default. For example, a US rock with C 0 gets C 500 and
                ' RockQu 1000.
                If s.RockQu = 0 Then s.RockQu = s.Cohesion * 2.0
        End Select

        ' Set defaults for stress-dependent properties
        If s.PoissonRatio = 0 Then s.PoissonRatio = 0.3
        ' 2116 and 100 both correspond to one atmosphere, in psf and kPa. KoNC below uses FR after
        ' the type defaults. For example, FR 32 gives 1 - sin 32° = 0.470, and an unlisted type
        ' with FR 0 gives 1.0.
        If s.Pref = 0 Then s.Pref = If(P3.GeneralInfo.UnitSystem = eUnitSystem.eUS, 2116.0, 100.0)  ' Default reference pressure

        ' Calculate earth pressure coefficient
        s.KoNormallyConsolidated = 1.0 - Math.Sin(s.FrictionAngle * Math.PI / 180.0)  ' Simplified Ko calculation
        s.NormalisedOcr = 0.8
        ' OCR is always reset to 1, overwriting any earlier value.
        s.OCR = 1.0   ' Start with no OCR

        s.EurRatio = 3.0
        s.nHammer = 70

    End Sub

    ''' <summary>
    ''' Calculates stress-dependent soil properties with depth conversion
    ''' </summary>
    ''' <param name="targetSoil">Soil object to update</param>
    ''' <param name="fhwaSoil">FHWA soil data</param>
    ''' <param name="gwtDepth">Groundwater table depth in meters</param>
    ''' <remarks>Uses the depth conversion rules from FHWAUnitConverter</remarks>
    Private Sub CalculateStressDependentPropertiesFixed(ByRef targetSoil As EarthPressure.SoilLayer2,
                                       fhwaSoil As FHWASoilLayer, gwtDepth As Double)

        ' The 5 m default is used as is, without halving, when DepthToBottom is 0 or less.
        Dim soilDepth As Double = 5.0  ' Default depth in meters

        If fhwaSoil.DepthToBottom > 0 Then

            ' Use the established conversion function for depths
            Dim convertedDepth As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(fhwaSoil.DepthToBottom,
            "tbl_DeepFoundationSoilLayer", "dbl_KeyDepthToBottom")

            If convertedDepth IsNot Nothing Then
                ' Half the bottom depth is used as the representative depth. For example, a bottom
                ' of 8 m gives 4 m.
                soilDepth = convertedDepth.Value / 2.0  ' Convert to meters and use mid-layer depth
                Console.WriteLine($"Converted soil depth: {fhwaSoil.DepthToBottom} -> {convertedDepth.Value} m")
            Else
                ' Fallback to manual conversion if function fails
                soilDepth = fhwaSoil.DepthToBottom / 1000.0 / 2.0
                Console.WriteLine($"Manual conversion soil depth: {fhwaSoil.DepthToBottom} mm -> {soilDepth * 2.0} m")
            End If

        End If

        ' For example, gt 18 at 4 m gives 72. With the water table at 2 m, the effective stress
        ' below is 72 - 10*2 = 52. Above the water table there is no reduction.
        Dim sigma_v_total As Double = targetSoil.UnitWeightTotal * soilDepth
        Dim sigma_v_effective As Double = sigma_v_total - 10.0 * Math.Max(0, soilDepth - gwtDepth)

        ' Store for reference
        targetSoil.SVtot = sigma_v_total
        ' SVtot and SVeff are read later to back out depth and normalise SPT and CPT values.
        targetSoil.SVeff = sigma_v_effective

    End Sub

    ''' <summary>
    ''' Sets soil analysis parameters including model types and consolidation properties
    ''' </summary>
    ''' <param name="s">Soil object to update with analysis parameters</param>
    Private Sub SetAnalysisParameters(ByRef s As EarthPressure.SoilLayer2)

        ' Basic analysis parameters
        s.IsDrained = True  ' Assume able to drain - safe assumption 
        ' This overwrites any kReese set earlier, including the value from
        ' SetDefaultSoilProperties in CreateDefaultSoil.
        s.kReese = 8000 ' nominal value

        If s.e50 <= 0 Then s.e50 = 0.02  ' Typical value if not set
        ' Assign typical parameters based on soil type
        ' Note: Cc, Cr, e0 would be added here if they existed in the Soil class
        Select Case s.SoilType
            Case EarthPressure.SoilLayer2.soilUSCS.soilCL
                s.Model = EarthPressure.SoilLayer2.soilModel.Cohesionless
                s.SpringType = DeepFoundations.LateralSpringType.eTZsmithPYsand
                s.UnDrainedType = 0
                'Typical values if they existed in the model:
                'Cc = 0.3, Cr = 0.08, e0 = 0.8 for medium clay
                s.IsUndrained = True
                s.PoissonRatio = 0.4 ' Poisson's ratio for clay

            ' SP is handled here but has no case in SetDefaultSoilProperties.
            Case EarthPressure.SoilLayer2.soilUSCS.soilGW, EarthPressure.SoilLayer2.soilUSCS.soilSP
                ' Gravel and poorly graded sand
                If s.kReese <= 0 Then s.kReese = 12000
                s.Model = EarthPressure.SoilLayer2.soilModel.Cohesionless
                s.SpringType = DeepFoundations.LateralSpringType.eTZmodCohesionless
                s.IsDrained = True
                s.PoissonRatio = 0.3 ' Poisson's ratio for dense sand and gravel
            Case EarthPressure.SoilLayer2.soilUSCS.soilSW
                ' Medium sand
                s.Model = EarthPressure.SoilLayer2.soilModel.Cohesionless ' Cohesionless soil
                s.SpringType = DeepFoundations.LateralSpringType.eTZmodCohesionless
                s.IsDrained = True
                If s.kReese <= 0 Then s.kReese = 9000
                s.PoissonRatio = 0.35 ' Poisson's ratio for medium sand
            Case EarthPressure.SoilLayer2.soilUSCS.soilML
                ' Silt
                s.Model = EarthPressure.SoilLayer2.soilModel.Cohesionless
                s.SpringType = DeepFoundations.LateralSpringType.eBilinearSand
                If s.kReese <= 0 Then s.kReese = 4000
                s.PoissonRatio = 0.35 ' Poisson's ratio for silt

            Case EarthPressure.SoilLayer2.soilUSCS.soilBR ' Rock
                s.Model = EarthPressure.SoilLayer2.soilModel.Rock
                s.SpringType = DeepFoundations.LateralSpringType.eTZmodCohesionless
                If s.kReese <= 0 Then s.kReese = 62000  ' stiff rock like decomposed rock
                s.PoissonRatio = 0.15 ' Poisson's ratio for rock

        End Select

        ' Hydraulic conductivity estimates based on soil type
        ' These are rough estimates; better data would come from lab tests
        s.ShearStiffnessX = If(s.SoilType = EarthPressure.SoilLayer2.soilUSCS.soilCL, 0.00000001, 0.00001)  ' Clay vs Sand
        ' For example, the clay Kx of 1e-8 gives a Kz of 3e-9.
        s.ShearStiffnessZ = s.ShearStiffnessX * 0.3  ' Vertical much lower than horizontal

    End Sub

#End Region

#Region "SPT/CPT Correlation Applications"

    ''' <summary>
    ''' Applies SPT/CPT correlations to refine soil parameters
    ''' </summary>
    ''' <param name="targetSoil">Soil object to update</param>
    ''' <param name="projectData">Project data containing test results</param>
    Private Sub ApplySPTCPTCorrelations(ByRef targetSoil As EarthPressure.SoilLayer2, projectData As FHWAProjectData)

        ' Find matching SPT data point for this soil layer
        For Each sptPoint In projectData.SPTData
            ' Depth is recovered as SVtot/gt, so this relies on
            ' CalculateStressDependentPropertiesFixed having run and on gt being nonzero. For
            ' example, SVtot 72 with gt 18 gives 4 m. The first point in list order within 5 m is
            ' used, not the nearest one.
            If Math.Abs(sptPoint.Depth - targetSoil.SVtot / targetSoil.UnitWeightTotal) < 5.0 Then ' Within 5 m
                targetSoil.nSPT = sptPoint.SPTValue
                targetSoil.N60 = sptPoint.SPTValue ' Assume measured SPT is corrected
                targetSoil.RQD = sptPoint.RQD
                ApplySPTCorrelations(targetSoil)
                Exit For
            End If
        Next

        ' Apply CPT correlations if data exists
        For Each cptPoint In projectData.CPTData
            If Math.Abs(cptPoint.Depth - targetSoil.SVtot / targetSoil.UnitWeightTotal) < 5.0 Then ' Within 5 m
                If cptPoint.SleeveFriction IsNot Nothing Then
                    targetSoil.qS = cptPoint.SleeveFriction.Value  ' kPa
                End If
                ' ConeResistance must have a value here, since reading Value on an empty Nullable
                ' throws.
                targetSoil.qC = cptPoint.ConeResistance.Value   ' kPa
                ApplyCPTCorrelations(targetSoil)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Applies SPT-based correlations to adjust soil friction angle and strength
    ''' </summary>
    ''' <param name="targetSoil">Soil object to update with SPT correlations</param>
    Private Sub ApplySPTCorrelations(ByRef targetSoil As EarthPressure.SoilLayer2)

        ' The gate reads nSPT but the formulas read N60; both are set to the same value before
        ' this call.
        If targetSoil.nSPT > 0 Then
            Select Case targetSoil.SoilType
                Case EarthPressure.SoilLayer2.soilUSCS.soilSW  ' Clean sand
                    ' Correlate friction angle with N60
                    If targetSoil.SVeff > 0 Then
                        ' The blow count is normalised to 100 kPa effective stress. For example,
                        ' N60 10 at SVeff 100 gives 10 and FR 43. N60 20 at SVeff 25 gives 40, so
                        ' FR 52 is capped at 45. A zero N60 gives Log10 of negative infinity,
                        ' which the Max clamps to 28.
                        Dim N1_60 As Double = targetSoil.N60 * Math.Sqrt(100.0 / targetSoil.SVeff)  ' Normalized
                        targetSoil.FrictionAngle = 28.0 + 15.0 * Math.Log10(N1_60)  ' Peck et al. (1974)
                        targetSoil.FrictionAngle = Math.Max(28, Math.Min(45, targetSoil.FrictionAngle))
                    End If

                Case EarthPressure.SoilLayer2.soilUSCS.soilCL  ' Clay
                    ' Undrained shear strength from N60
                    targetSoil.UndrainedShearStrength = targetSoil.N60 * 6.0  ' Simplified correlation (kPa)
                    ' Su is 6*N60 clamped to 10..500. For example, N60 100 gives 600, which is
                    ' capped at 500.
                    targetSoil.UndrainedShearStrength = Math.Max(10, Math.Min(500, targetSoil.UndrainedShearStrength))

                Case EarthPressure.SoilLayer2.soilUSCS.soilML  ' Silt
                    ' Intermediate correlations
                    targetSoil.FrictionAngle = 25.0 + 10.0 * Math.Log10(Math.Max(1, targetSoil.N60))
                    targetSoil.UndrainedShearStrength = targetSoil.N60 * 4.0  ' Between clay and sand values
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Applies CPT-based correlations to refine soil parameters
    ''' </summary>
    ''' <param name="targetSoil">Soil object to update with CPT correlations</param>
    Private Sub ApplyCPTCorrelations(ByRef targetSoil As EarthPressure.SoilLayer2)

        If targetSoil.qC > 0 Then
            Select Case targetSoil.SoilType
                Case EarthPressure.SoilLayer2.soilUSCS.soilSW  ' Sand
                    ' Robertson & Campanella correlation for friction angle
                    If targetSoil.SVeff > 0 Then
                        ' Tip resistance is normalised by stress. For example, qC 2000 at SVeff
                        ' 100 gives qc1 20 and FR 40.0. qC 5000 at SVeff 50 gives 141.4, so FR
                        ' 53.1 is capped at 45.
                        Dim qc1 As Double = targetSoil.qC / targetSoil.SVeff * Math.Sqrt(100.0 / targetSoil.SVeff)  ' Normalized tip resistance
                        targetSoil.FrictionAngle = 15.4 * Math.Log10(qc1) + 20.0
                        targetSoil.FrictionAngle = Math.Max(28, Math.Min(45, targetSoil.FrictionAngle))
                    End If

                Case EarthPressure.SoilLayer2.soilUSCS.soilCL  ' Clay
                    ' Undrained shear strength
                    targetSoil.UndrainedShearStrength = targetSoil.qC / 15.0  ' Note: This would need Nk factor
                    targetSoil.UndrainedShearStrength = Math.Max(10, Math.Min(500, targetSoil.UndrainedShearStrength))
            End Select
        End If

    End Sub

#End Region

#Region "Default Object Creation"

    ''' <summary>
    ''' Creates a default boring when none exists in FHWA data
    ''' </summary>
    ''' <param name="P3">Project data object to add boring to</param>
    ''' <param name="groundElevation">Ground surface elevation</param>
    Private Sub CreateDefaultBoring(ByRef P3 As CountryLookup.ProjectModel, groundElevation As Double)

        ' Create a default boring when none exists in FHWA data
        Dim defaultBoring As New BoringHelpers.Boring(False)  ' False = don't show add layer form
        defaultBoring.Name = "Default Boring"
        defaultBoring.X = 0.0  ' Center of pile system
        defaultBoring.Y = 0.0
        defaultBoring.Z = groundElevation

        ' Add a single layer spanning the soil profile
        If P3.Sleeves.Count <= 1 AndAlso P3.Sleeves.Count > 0 Then
            Dim defaultLayer As New SoilLayer()
            defaultLayer.EL = groundElevation - 10.0  ' 10m thick layer
            defaultLayer.SoilTypeIndex = 1  ' Use first soil type (index 1 after default sand at 0)
            defaultLayer.OCR = 1.0      ' No overconsolidation
            defaultLayer.Ko = 0.5       ' Default lateral earth pressure coefficient
            defaultBoring.Layers.Add(defaultLayer)
        End If
        defaultBoring.Layers(1).SoilTypeIndex = 1
        defaultBoring.Layers(1).EL = groundElevation
        defaultBoring.Layers(1).SoilTypeIndex = 1
        defaultBoring.Layers(1).OCR = 1.0
        defaultBoring.Layers(1).Ko = 0.5

        P3.Borings.Add(defaultBoring)

    End Sub

    ''' <summary>
    ''' Creates a default sandy soil object
    ''' </summary>
    ''' <param name="P3">Project data for unit system reference</param>
    ''' <returns>Configured default soil object</returns>
    Private Function CreateDefaultSoil(ByRef P3 As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2

        Dim s As New EarthPressure.SoilLayer2 With {
        .Name = "Default Sand",
        .Description = "Default sand soil",
        .SoilType = EarthPressure.SoilLayer2.soilUSCS.soilSW,
        .ColorCode = EarthPressure.SoilLayer2.ASTM.Sand,
        .UnitWeightTotal = 17.0,
        .UnitWeightDry = 16.5,
        .ElasticModulus = 15000,
        .FrictionAngle = 28.0,
        .ModulusExponent = 0.5,
        .Model = EarthPressure.SoilLayer2.soilModel.Cohesionless,
        .Pref = 100.0
        }

        ' SetDefaultSoilProperties fills only zero fields, so the initializer values for FR, E, m
        ' and Pref are kept. SetAnalysisParameters then overwrites kReese and v.
        SetDefaultSoilProperties(s, P3)
        SetAnalysisParameters(s)

        ' Set default color based on soil type
        s.Color = GetSoilTypeColor(s.SoilType)

        Return s
    End Function

    ''' <summary>
    ''' Gets standard color for soil type visualization
    ''' </summary>
    ''' <param name="soilType">uscs soil type code</param>
    ''' <returns>Color representing the soil type</returns>
    Private Function GetSoilTypeColor(soilType As Integer) As Color
        Select Case soilType
            Case EarthPressure.SoilLayer2.soilUSCS.soilCL             ' Clay - Peru
                Return Color.FromArgb(205, 133, 63)
            Case EarthPressure.SoilLayer2.soilUSCS.soilSW             ' Sand - light peach
                Return Color.FromArgb(238, 203, 173)
            Case EarthPressure.SoilLayer2.soilUSCS.soilML             ' Silt - Rosy Brown
                Return Color.FromArgb(188, 143, 143)
            Case EarthPressure.SoilLayer2.soilUSCS.soilGW             ' Gravel - Dark Gray
                Return Color.FromArgb(169, 169, 169)
            Case EarthPressure.SoilLayer2.soilUSCS.soilBR             ' Rock - Dim Gray
                Return Color.FromArgb(105, 105, 105)
            Case EarthPressure.SoilLayer2.soilUSCS.soilSP             ' Poorly graded sand - Sienna
                Return Color.FromArgb(160, 82, 45)
            Case Else
                ' Any type not listed above, for example rock codes other than soilBR, is drawn
                ' light gray.
                Return Color.FromArgb(220, 220, 220) ' Light gray for unknown
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Earth pressure coefficient at rest for an overconsolidated soil
    ''' </summary>
    ''' <param name="soilItem">Soil providing the friction angle</param>
    ''' <param name="ocr">Overconsolidation ratio</param>
    Private Function Ko_nOCR(ByVal soilItem As EarthPressure.SoilLayer2, ByVal ocr As Double) As Double
        ' The exponent is fixed at 0.5 here and does not read the soil's nOCR. For example, FR 30
        ' with OCR 4 gives 0.5*2 = 1.0.
        Return (1.0 - Math.Sin(soilItem.FrictionAngle * Math.PI / 180.0)) * Math.Pow(ocr, 0.5)
    End Function

#Region "CPT Data Import"

    ''' <summary>
    ''' Imports CPT logs from FHWA database with unified error checking
    ''' </summary>
    ''' <param name="P3">Project data</param>
    ''' <param name="projectData">FHWA project data</param>
    Private Sub ImportCPTDataFromFHWA(projectData As FHWAProjectData, ByRef P3 As CountryLookup.ProjectModel)

        ' Need to import the entire CPT profile at this stage before analysis

        ' Group CPT data by exploration location (similar to SPT grouping)
        Dim cptgrouped = projectData.CPTData.GroupBy(Function(c) c.ExplorationName)

        ' Initialize cptlog structure
        P3.CptRecords = New List(Of CptAnalysis.CptSounding)

        ' =====  Extract Groundwater Table as Single Double Value =====
        Dim groundwaterDepth As Double = 3.0  ' Default groundwater depth in meters

        ' Method 1: From project information (convert to meters)
        If projectData.ProjectInfo.GroundWaterLevel IsNot Nothing Then
            If projectData.ProjectInfo.GroundWaterLevel < 0 Then
                groundwaterDepth = projectData.ProjectInfo.GroundWaterLevel.Value
            Else
                Dim convertedGWT As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(projectData.ProjectInfo.GroundWaterLevel, "tbl_Project", "dbl_DepthToWaterStatic")
                ' Only a positive converted value replaces the 3.0 m default.
                If convertedGWT IsNot Nothing AndAlso convertedGWT.Value > 0 Then
                    groundwaterDepth = convertedGWT.Value
                    Console.WriteLine($"Using project water table depth: {groundwaterDepth} m below ground")
                End If

                ' Method 2: Fallback to average from borings if project GWT not available
                If groundwaterDepth = 3.0 AndAlso projectData.Borings IsNot Nothing AndAlso projectData.Borings.Count > 0 Then
                    ' Use average groundwater depth from available borings
                    Dim validGwtDepths As New List(Of Double)
                    ' This averaging is reached only when the project level is non-negative and
                    ' the depth still equals exactly the 3.0 default. That includes a project
                    ' value that converts to exactly 3.0.
                    For Each fhwaBoring In projectData.Borings
                        If fhwaBoring.WaterLevel IsNot Nothing AndAlso fhwaBoring.WaterLevel > 0 Then
                            ' Convert boring water level to meters
                            Dim convertedBoringGWT As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(fhwaBoring.WaterLevel, "tbl_Exploration", "dbl_DepthToWaterStatic")
                            If convertedBoringGWT IsNot Nothing Then
                                validGwtDepths.Add(convertedBoringGWT.Value)
                            End If
                        End If
                    Next

                    If validGwtDepths.Count > 0 Then
                        ' This is a plain average of the converted boring levels. For example,
                        ' levels of 2.0 and 4.0 give 3.0 m.
                        groundwaterDepth = validGwtDepths.Average()
                        Console.WriteLine($"Using average boring water table depth: {groundwaterDepth:F1} m below ground")
                    End If
                End If
            End If
        End If


        ' =====  Import CPT Data For Each Exploration with Shared Error Checking =====
        Dim cptIndex As Integer = -1

        ' Each exploration gets its own Try. A failure anywhere outside the per-point block skips
        ' that log without a message and moves on to the next group.
        For Each explorationGroup In cptgrouped
            Try
                cptIndex += 1

                ' Create CPT log with consistent Name handling
                Dim logEntry As New CptAnalysis.CptSounding(P3.GeneralInfo.UnitSystem)
                logEntry.Name = explorationGroup.Key  ' Use the grouping key as name
                logEntry.Name = logEntry.Name.TrimEnd(" "c)  ' Trim any trailing spaces

                logEntry.WaterDepth = groundwaterDepth

                ' Process CPT points for this exploration (sorted by depth)
                Dim cptPoints As List(Of FHWACPTPoint) = explorationGroup.OrderBy(Function(p) p.Depth).ToList()

                ' GroupBy never yields an empty group, so the upper bound Count - 1 is at least 0.
                logEntry.LogPoints = New CptAnalysis.SoilLayer2(cptPoints.Count - 1) {}
                logEntry.BearingCapacityFactor = 15.0  ' Default cone factor

                Dim prevDepth As Double = 0.0
                Dim iMaxLastPoint As Integer = cptPoints.Count - 1

                ' The deepest point of the sorted list sets the scale for the whole log. For
                ' example, a converted depth of 300 gives a multiplier of 0.1, so every depth in
                ' the log is read as a tenth (300 becomes 30).
                Dim depthConversion As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(cptPoints(iMaxLastPoint).Depth, "tbl_ExplorationCPT", "dbl_KeyDepth")
                Dim multiplier As Double = 1
                If depthConversion IsNot Nothing Then
                    If depthConversion > 250 Then multiplier *= 0.1
                End If


                ' =====  Determine Automatic Unit Conversion for Stresses =====
                Dim stressConversionMultiplier As Double = 1000  ' Default divisor

                ' Use the first cone resistance values to determine the unit conversion
                If iMaxLastPoint > 0 Then
                    ' The divisor is picked from the first point only, and only when there are at
                    ' least two points. A single-point log keeps 1000. The second-point check
                    ' below can still override this choice.
                    If cptPoints(0).ConeResistance >= 50000000 Then
                        ' Very large values: use 10,000 divisor
                        stressConversionMultiplier = 10000
                    ElseIf cptPoints(0).ConeResistance >= 100000 Then
                        ' Medium values: use 1,000 divisor
                        stressConversionMultiplier = 1000
                    End If

                    ' Additional check: if stresses seem very small, they're probably in different units
                    If cptPoints(1).ConeResistance < 3000 Then
                        ' This runs after the first-point thresholds and overrides them. For
                        ' example, a first cone value of 60,000,000 with a second value under 3000
                        ' ends with a divisor of 1.
                        stressConversionMultiplier = 1
                    End If
                End If
                ' =====  Convert CPT Data Points to Internal Format with Unified Error Checking=====
                For i As Integer = 0 To iMaxLastPoint
                    logEntry.LogPoints(i) = New CptAnalysis.SoilLayer2
                    logEntry.LogPoints(i).Correlations = New CptAnalysis.CptSample

                    ' Basic depth conversion
                    Dim convertedDepth As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(cptPoints(i).Depth, "tbl_ExplorationCPT", "dbl_KeyDepth")
                    Dim iDepth As Double
                    If convertedDepth IsNot Nothing Then
                        ' Successful conversion to meters
                        iDepth = convertedDepth.Value
                    Else
                        ' Fallback: assume depth is already in millimeters and needs conversion
                        iDepth = cptPoints(i).Depth / 1000.0
                    End If
                    ' The multiplier applies to both converted and fallback depths, so every point
                    ' in the log uses the same scale.
                    iDepth *= multiplier

                    ' Set depth interval
                    logEntry.LogPoints(i).StartDepth = prevDepth
                    logEntry.LogPoints(i).EndDepth = iDepth
                    prevDepth = iDepth

                    ' ===== MEASURED PORE PRESSURE =====
                    If (cptPoints(i).PorePressure) IsNot Nothing Then
                        ' FHWA--> kPa

                        Dim PP As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(cptPoints(i).PorePressure, "tbl_ExplorationCPT", "dbl_MeasuredPorePressure")

                        If PP IsNot Nothing Then
                            ' The stress divisor is applied on top of the converter's result.
                            logEntry.LogPoints(i).Correlations.PoreWaterPressure = PP.Value / stressConversionMultiplier
                        Else
                            ' Conversion failed - use unit detection
                            If cptPoints(i).PorePressure > 1000 Then
                                ' Likely Pa units -> convert to kPa
                                logEntry.LogPoints(i).Correlations.PoreWaterPressure = cptPoints(i).PorePressure.Value / 1000.0
                            Else
                                ' Already likely in kPa
                                logEntry.LogPoints(i).Correlations.PoreWaterPressure = cptPoints(i).PorePressure.Value
                            End If
                        End If

                    Else
                        ' No measured pore pressure - calculate hydrostatic if below groundwater level
                        If iDepth > groundwaterDepth Then
                            Dim water_unit_weight As Double = 10.0  ' kN/m³ - SI value
                            ' Hydrostatic pressure uses 10 kN/m³. For example, a depth of 8 m with
                            ' the water table at 3 m gives 50 kPa. At or above the water table, u2
                            ' is 0.
                            logEntry.LogPoints(i).Correlations.PoreWaterPressure = water_unit_weight * (iDepth - groundwaterDepth)
                            Console.WriteLine($"Calculated u2 = {logEntry.LogPoints(i).Correlations.PoreWaterPressure:F1} kPa at depth {iDepth:F1}m (GWT at {groundwaterDepth:F1}m)")
                        Else
                            logEntry.LogPoints(i).Correlations.PoreWaterPressure = 0.0
                        End If
                    End If

                    ' ===== CONE TIP RESISTANCE =====
                    Dim qt As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(cptPoints(i).ConeResistance, "tbl_ExplorationCPT", "dbl_UncorrectedTipResistance")

                    If qt IsNot Nothing Then
                        logEntry.LogPoints(i).Correlations.ConeResistance = qt.Value / stressConversionMultiplier
                    Else
                        If cptPoints(i).CorrectedQT IsNot Nothing Then
                            Dim qc_corr As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(cptPoints(i).CorrectedQT, "tbl_ExplorationCPT", "dbl_qtCorrectedConeTipResistance")
                            ' qc is back-calculated from the corrected tip as qt - 0.2*u2. For
                            ' example, qt 5000 with u2 100 gives qc 4980. This line needs the
                            ' corrected tip conversion to return a value.
                            logEntry.LogPoints(i).Correlations.qt = qc_corr.Value / stressConversionMultiplier
                            logEntry.LogPoints(i).Correlations.ConeResistance = logEntry.LogPoints(i).Correlations.qt - 0.2 * logEntry.LogPoints(i).Correlations.PoreWaterPressure
                        Else
                            logEntry.LogPoints(i).Correlations.ConeResistance = 0.0
                            ' Without any converted tip value, only raw values above 100000 are
                            ' kept (divided by 1000). Anything else leaves qc at 0.
                            If cptPoints(i).ConeResistance > 100000 Then logEntry.LogPoints(i).Correlations.ConeResistance = cptPoints(i).ConeResistance.Value / 1000.0
                        End If
                    End If

                    ' ===== SLEEVE FRICTION RESISTANCE =====
                    If cptPoints(i).SleeveFriction Is Nothing Then Throw New Exception()
                    ' This line is reached only when a sleeve reading exists. A missing reading
                    ' has already thrown on the line above to the outer Catch, which drops the
                    ' whole log, not just this point.
                    Dim fs As Double? = FHWAUnitConverter.ConvertFHWAFieldToDeepFND(cptPoints(i).SleeveFriction, "tbl_ExplorationCPT", "dbl_SleeveFriction")
                    If fs IsNot Nothing Then
                        logEntry.LogPoints(i).Correlations.SleeveFriction = fs.Value / stressConversionMultiplier
                    Else
                        logEntry.LogPoints(i).Correlations.SleeveFriction = cptPoints(i).SleeveFriction / stressConversionMultiplier
                    End If

                    ' ===== FRICTION RATIO (Usually Dimensionless Ratio) =====
                    If cptPoints(i).FrictionRatio IsNot Nothing Then
                        ' Rf is copied without scaling.
                        logEntry.LogPoints(i).Correlations.FrictionRatio = cptPoints(i).FrictionRatio  ' Usually in %, keep as percentage
                    End If

                    ' =====  Process Data Point
                    Try
                        Dim gammaSat As Double = 19.0      ' Default value (overridden by soil layers)
                        Dim gammaMoist As Double = 18.0    ' Default value (overridden by soil layers)
                        Dim gammaSub As Double = 10.0      ' Default submerged unit weight (kN/m³)

                        ' Try to get unit weights from soils data for better accuracy
                        If P3.Sleeves IsNot Nothing AndAlso P3.Sleeves.Count > 1 Then
                            ' This block needs more than one soil because entry 0 is skipped. The
                            ' average is recomputed and logged for every point, and it gives the
                            ' same result each time.
                            Dim avgGammaSat As Double = 0.0
                            Dim soilCount As Integer = 0

                            ' Average unit weights from actual soil layers
                            For Each soilEntry In P3.Sleeves.Skip(1)  ' Skip default sand
                                If soilEntry.UnitWeightTotal > 0 Then
                                    avgGammaSat += soilEntry.UnitWeightTotal
                                    soilCount += 1
                                End If
                            Next

                            If soilCount > 0 Then
                                gammaSat = avgGammaSat / soilCount
                                ' The moist weight is always taken 1 kN/m³ below the averaged
                                ' saturated weight. For example, 19 gives 18.
                                gammaMoist = gammaSat - 1.0  ' Typical moisture content difference
                                Console.WriteLine($"Using soil-based unit weights: γsat = {gammaSat:F1} kN/m³, γmoist = {gammaMoist:F1} kN/m³")
                            End If
                        End If

                        ' Calculate total overburden stress at this depth
                        Dim sigmaV_meta As Double
                        ' With the water table at 3 m, a depth of 8 m and the default weights,
                        ' total stress is 18*3 + 19*5 = 149 kPa. The effective stress below is
                        ' then 149 - 50 = 99 kPa.
                        If iDepth <= groundwaterDepth Then
                            ' Above water table - assume moist soil for entire depth
                            sigmaV_meta = gammaMoist * iDepth
                        Else
                            ' Below water table - mixed column
                            sigmaV_meta = gammaMoist * groundwaterDepth + gammaSat * (iDepth - groundwaterDepth)
                        End If

                        ' Calculate pore pressure
                        Dim u2_meta As Double
                        If iDepth <= groundwaterDepth Then
                            ' Above groundwater table
                            u2_meta = 0.0 ' No hydrostatic pressure above water table
                        Else
                            ' Below groundwater table - subtract hydrostatic pressure
                            Dim hydrostaticPressure = gammaSub * (iDepth - groundwaterDepth)
                            ' The pore pressure here comes from gammaSub (10 kN/m³), not from the
                            ' measured u2 stored above. With the water table at 3 m and a depth of
                            ' 8 m, it is 50 kPa.
                            u2_meta = hydrostaticPressure
                        End If

                        ' Effective stress = total stress - pore pressure
                        Dim sigmaV_prime As Double = sigmaV_meta - u2_meta

                        ' The computed stresses are passed alongside the sample data, which keeps
                        ' the measured or hydrostatic u2 set above.
                        logEntry.LogPoints(i).ProcessDataPoint(logEntry.LogPoints(i).Correlations, sigmaV_prime,
                                                         sigmaV_meta, P3.GeneralInfo,
                                                         gammaSub, gammaSat)
                    Catch ex As Exception
                        ' A failure here keeps the sample with its raw data and goes on to the
                        ' next point.
                        Console.WriteLine($"Error processing CPT point at depth {iDepth}m: {ex.Message}")
                        ' Continue processing other points rather than failing entirely
                    End Try

                Next

                ' Add to project
                P3.CptRecords.Add(logEntry)

                ' =====  Log Import Results =====
                Console.WriteLine($"Imported CPT log '{logEntry.Name}' with {logEntry.LogPoints.Length} points using GWT = {groundwaterDepth:F1}m")

            Catch ex As Exception
                ' Continue with other CPT explorations
            End Try
        Next
        Console.WriteLine($"Total CPT logs imported: {P3.CptRecords.Count}")


    End Sub

#End Region

End Module
