' Resolves soil properties, layer indices and layer values (OCR, Ko, undrained strength) at a
' point given by a stage, a horizontal position x and an elevation in a design section. The
' SoilAt_XYZ and LayerAt_XYZ overloads share one pattern. They either use the boring they are
' given or generate an equivalent boring at x from one of the section's surface lines, then hand
' it to a BASE routine. That routine checks the point against the ground surface and scans the
' boring's layers by elevation. SoilAt_XYZ_BASE then copies the layer's soil, picks drained or
' undrained strengths from the stage's UndrainedAnalysis mode and divides them by design-code
' factors. Soil results can be refined afterwards by SoilSuAt_XYZ and AdjustForSoilSuProfiles.
' Many thresholds, indices and flags here are read from BinaryResources instead of being written
' as literals.
Partial Module UnitConversions

    ''' <summary>
    ''' Soil properties at specific point (X,Y,Z) with parameters of EL and Y.
    ''' </summary>
    Function SoilAt_XYZ_BASE(ByRef stage As Integer,
                             ByRef x As Double,
                             ByRef elevation As Double,
                             ByRef section As SummaryTableBuilder.DesignSection,
                             ByRef boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2),
                             ByRef codes As SoilCodeDefaults.SoilCodeSet,
                             ByRef applyFactor As Boolean,
                             ByRef useSupportCodes As Boolean,
                             ByRef nailFactors As Boolean, ByRef project As CountryLookup.ProjectModel, Optional adjustValue As Double = 0) As EarthPressure.SoilLayer2
        Dim soil As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
        ' Every later assignment sits inside the elevation check below, so these values are what
        ' the caller receives when the point lies above the ground surface.
        soil.Cohesion = BinaryResources.GetDouble(8) : soil.FrictionAngle = BinaryResources.GetDouble(8) : soil.UnitWeightDry = BinaryResources.GetDouble(8) : soil.UnitWeightTotal = BinaryResources.GetDouble(8) : soil.Cohesion = BinaryResources.GetDouble(8)
        Dim n, layerIndex As Integer
        Dim cohesionFactor, suFactor, cFactor, frFactor, plFactor As Double
        Dim adjustSu As Boolean
        ' The point counts as inside the soil when its elevation is at or below this surface;
        ' above it, the default object is returned unchanged.
        Dim surfaceY As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, x, section, project)
        If elevation <= surfaceY Then
            layerIndex = BinaryResources.GetInt(0)
            ' The loop keeps the last index whose layer EL lies above the point. For example, with
            ' layer ELs of 10, 5 and 0 and an elevation of 3, the point is below 10 and 5 but not
            ' 0, so the layer with EL 5 wins. The loop's start and step come from BinaryResources.
            ' If no layer matches, layerIndex keeps the value assigned just before the loop.
            For n = BinaryResources.GetInt(0) To boring.Nlayers Step BinaryResources.GetInt(0)
                If elevation < boring.Layers(n).EL Then layerIndex = n
            Next
            ' Every later change in this method is made to soil, not to the entry in soils, so the
            ' factor divisions below act on this working object.
            soils.Item(boring.Layers(layerIndex).SoilTypeIndex).CopyTo(soil, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            ' The strength switch runs just for the soil type matching this resource value; other
            ' types keep the cohesion and friction angle filled in above.
            If soils.Item(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                ' The mode is read from the stage of the wall at a resource index, not from a wall
                ' chosen by x.
                Select Case section.Walls(BinaryResources.GetInt(1)).Stages(stage).UndrainedAnalysis
                    ' Mode 0 keeps the drained cohesion and friction angle of the soil type.
                    Case Is = 0 'Frictional
                        soil.Cohesion = soils.Item(boring.Layers(layerIndex).SoilTypeIndex).Cohesion
                        soil.FrictionAngle = soils.Item(boring.Layers(layerIndex).SoilTypeIndex).FrictionAngle
                    ' Mode 1 puts undrained shear strength into Cohesion and a resource value into
                    ' FrictionAngle. It also sets adjustSu, which is what allows the Su profile
                    ' step further down to run.
                    Case Is = 1
                        soil.FrictionAngle = BinaryResources.GetDouble(8)
                        soil.Cohesion = soils.Item(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength
                        adjustSu = BinaryResources.GetInt(0) <> 0
                    ' Mode 2 behaves like mode 1, but just for soil types flagged IsUndrained;
                    ' drained types keep the values filled in above and leave adjustSu False.
                    Case Is = 2
                        If soils.Item(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained Then
                            soil.FrictionAngle = BinaryResources.GetDouble(8)
                            soil.Cohesion = soils.Item(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength
                            adjustSu = BinaryResources.GetInt(0) <> 0
                        End If
                    ' Mode 3 pairs undrained shear strength with FRu and never sets adjustSu, so
                    ' no Su profile adjustment follows for it.
                    Case Is = 3 'coupled
                        soil.FrictionAngle = soils.Item(boring.Layers(layerIndex).SoilTypeIndex).FRu
                        soil.Cohesion = soils.Item(boring.Layers(layerIndex).SoilTypeIndex).UndrainedShearStrength
                End Select

                ' Su profiles are applied when the section has more profile tags than the resource
                ' threshold and a case above set adjustSu. They act on the strength just chosen
                ' and before any code factor divides it.
                If section.SuProfileTags.Count > BinaryResources.GetInt(1) Then
                    If adjustSu = True Then
                        AdjustForSoilSuProfiles(soil, boring.Layers(layerIndex).SoilTypeIndex, stage, boring, section, elevation, project.SuProfiles)
                    End If
                End If

            End If
            ' The anisotropy adjustment runs before the code factors, so the divisions below apply
            ' to the adjusted strength.
            If soil.AnisotropyMode > BinaryResources.GetInt(1) Then soil.SetAdjustedStrength(adjustValue, BinaryResources.GetInt(0) <> 0, section.Walls(BinaryResources.GetInt(1)).Stages(stage).UndrainedAnalysis)
            ' This block is entered when the first stage allows multiple codes or support codes
            ' are off. Inside it, the factors are either read from the stage's code column and
            ' case, or control jumps to TestFactors, skipping the support-code and main factoring
            ' steps.
            If section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UseMultipleCodes OrElse useSupportCodes = False Then
                ' All three conditions must hold: soil UseInVariation, the stage's SoilCode_Use,
                ' and UseMultipleCodes mapped to 1 or 0 and compared with a resource value.
                If soil.UseInVariation And section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Use And If(section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1) Then
                    ' Every factor is first reset to one resource value so that a factor not read
                    ' from the code table still has a defined divisor.
                    cFactor = BinaryResources.GetDouble(9) : suFactor = BinaryResources.GetDouble(9) : frFactor = BinaryResources.GetDouble(9) : plFactor = BinaryResources.GetDouble(9) : cohesionFactor = BinaryResources.GetDouble(9)
                    ' nailFactors selects the NailM columns for friction, cohesion and Su, while
                    ' the PL factor is F_PL in both branches.
                    If nailFactors = False Then
                        frFactor = SoilCodeDefaults.Columns(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Index).Cases(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Case).F_Fr
                        cFactor = SoilCodeDefaults.Columns(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Index).Cases(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Case).F_C
                        suFactor = SoilCodeDefaults.Columns(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Index).Cases(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Case).F_Su
                        plFactor = SoilCodeDefaults.Columns(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Index).Cases(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Case).F_PL
                    Else
                        frFactor = SoilCodeDefaults.Columns(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Index).Cases(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Case).F_FrNailM
                        cFactor = SoilCodeDefaults.Columns(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Index).Cases(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Case).F_CnailM
                        suFactor = SoilCodeDefaults.Columns(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Index).Cases(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Case).F_SuNailM
                        plFactor = SoilCodeDefaults.Columns(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Index).Cases(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Case).F_PL
                    End If

                Else
                    GoTo TestFactors
                End If

            End If


            ' Support codes take friction, cohesion and Su factors from the section's support at a
            ' resource index, overriding any values set in the block above. The PL factor still
            ' comes from the stage's code. When useSupportCodes is False, reaching this point
            ' means the block above has already set every factor.
            If useSupportCodes = True Then
                cohesionFactor = BinaryResources.GetDouble(9)
                plFactor = SoilCodeDefaults.Columns(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Index).Cases(section.Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Case).F_PL
                If nailFactors = False Then
                    frFactor = SoilCodeDefaults.Columns(section.Supports(BinaryResources.GetInt(1)).SoilCode_Index).Cases(section.Supports(BinaryResources.GetInt(1)).SoilCode_Case).F_Fr
                    cFactor = SoilCodeDefaults.Columns(section.Supports(BinaryResources.GetInt(1)).SoilCode_Index).Cases(section.Supports(BinaryResources.GetInt(1)).SoilCode_Case).F_C
                    suFactor = SoilCodeDefaults.Columns(section.Supports(BinaryResources.GetInt(1)).SoilCode_Index).Cases(section.Supports(BinaryResources.GetInt(1)).SoilCode_Case).F_Su
                Else
                    frFactor = SoilCodeDefaults.Columns(section.Supports(BinaryResources.GetInt(1)).SoilCode_Index).Cases(section.Supports(BinaryResources.GetInt(1)).SoilCode_Case).F_FrNailM
                    cFactor = SoilCodeDefaults.Columns(section.Supports(BinaryResources.GetInt(1)).SoilCode_Index).Cases(section.Supports(BinaryResources.GetInt(1)).SoilCode_Case).F_CnailM
                    suFactor = SoilCodeDefaults.Columns(section.Supports(BinaryResources.GetInt(1)).SoilCode_Index).Cases(section.Supports(BinaryResources.GetInt(1)).SoilCode_Case).F_SuNailM
                End If

            End If


            ' cohesionFactor matches the strength placed in Cohesion by the first switch: cFactor
            ' for drained cohesion and suFactor for undrained strength. This switch reads
            ' UndrainedAnalysis from a stage at a resource index.
            If soils.Item(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                Select Case section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UndrainedAnalysis
                    Case Is = 0
                        cohesionFactor = cFactor
                    Case Is = 1
                        cohesionFactor = suFactor
                    Case Is = 2
                        If soils.Item(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained Then
                            cohesionFactor = suFactor
                        Else
                            cohesionFactor = cFactor
                        End If
                    Case Is = 3
                        cohesionFactor = suFactor
                End Select
                ' Each angle is scaled by the ratio of two resource values, its tangent is divided
                ' by the factor, and the arctangent is scaled back by the inverse ratio. For
                ' example, a tangent of 0.6 with a factor of 1.2 becomes 0.5 before the
                ' arctangent. FRu uses suFactor; the other two angles use frFactor.
                soil.FRu = Math.Atan(Math.Tan(soil.FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / suFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                soil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(soil.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                soil.FRpeak = Math.Atan(Math.Tan(soil.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
            Else
                ' For other soil types, both ConstantVolumeFrictionAngle and FRpeak are rebuilt
                ' from the still unfactored FrictionAngle, replacing whatever the layer's soil
                ' held.
                cohesionFactor = cFactor
                soil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                soil.FRpeak = Math.Atan(Math.Tan(soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
            End If

            ' When UndrainedAnalysis equals this resource value for the matching soil type,
            ' FrictionAngle is divided by the Su factor instead of the friction factor.
            If soils.Item(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) And section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UndrainedAnalysis = BinaryResources.GetInt(2) Then
                frFactor = suFactor
            End If
            ' FrictionAngle is factored after the derivations above have read its original value;
            ' moving this line earlier would reduce the derived angles twice.
            soil.FrictionAngle = Math.Atan(Math.Tan(soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
            ' Factors are divisors. For example, a cohesion of 20 with a factor of 1.25 becomes
            ' 16, and a factor of 1 leaves the value unchanged.
            soil.Cohesion = soil.Cohesion / cohesionFactor

            ' The jump after PL skips the TestFactors block, so a soil factored in this path is
            ' not divided a second time.
            soil.PL = soil.PL / plFactor
            GoTo ApplyFriction

' TestFactors is reached when the stage's code conditions fail. Here the factors come from the
' codes set passed in, at a case chosen by a resource index, provided the soil has UseInVariation
' and the first stage allows multiple codes; otherwise strengths stay unfactored.
TestFactors:
            If soil.UseInVariation And section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UseMultipleCodes Then

                cFactor = BinaryResources.GetDouble(9) : suFactor = BinaryResources.GetDouble(9) : frFactor = BinaryResources.GetDouble(9) : plFactor = BinaryResources.GetDouble(9) : cohesionFactor = BinaryResources.GetDouble(9)
                If nailFactors = False Then
                    frFactor = codes.Cases(BinaryResources.GetInt(1)).F_Fr
                    cFactor = codes.Cases(BinaryResources.GetInt(1)).F_C
                    suFactor = codes.Cases(BinaryResources.GetInt(1)).F_Su
                Else
                    frFactor = codes.Cases(BinaryResources.GetInt(1)).F_FrNailM
                    cFactor = codes.Cases(BinaryResources.GetInt(1)).F_CnailM
                    suFactor = codes.Cases(BinaryResources.GetInt(1)).F_SuNailM
                End If
                ' The same cohesion-factor selection and angle derivations as the main path, using
                ' the codes-set factors.
                If soils.Item(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                    Select Case section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UndrainedAnalysis
                        Case Is = 0
                            cohesionFactor = cFactor
                        Case Is = 1
                            cohesionFactor = suFactor
                        Case Is = 2
                            If soils.Item(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained Then
                                cohesionFactor = suFactor
                            Else
                                cohesionFactor = cFactor
                            End If
                        Case Is = 3
                            cohesionFactor = suFactor
                    End Select
                    soil.FRu = Math.Atan(Math.Tan(soil.FRu * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / suFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                    soil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(soil.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                    soil.FRpeak = Math.Atan(Math.Tan(soil.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                Else
                    cohesionFactor = cFactor
                    soil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                    soil.FRpeak = Math.Atan(Math.Tan(soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                End If

                ' As in the main path, the Su factor replaces the friction factor for this soil
                ' type and mode.
                If soils.Item(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) And section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).UndrainedAnalysis = BinaryResources.GetInt(2) Then
                    frFactor = suFactor
                End If

                ' As before, FrictionAngle is reduced after the derived angles have used its
                ' unfactored value.
                soil.FrictionAngle = Math.Atan(Math.Tan(soil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / frFactor) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                soil.Cohesion = soil.Cohesion / cohesionFactor

            End If

' Both the factored and unfactored paths end here. When applyFactor is set, the four friction
' angles are multiplied by one resource value, while cohesion and PL are left as they are.
ApplyFriction:
            If applyFactor Then
                soil.FRu *= BinaryResources.GetDouble(242) : soil.FrictionAngle *= BinaryResources.GetDouble(242) : soil.ConstantVolumeFrictionAngle *= BinaryResources.GetDouble(242) : soil.FRpeak *= BinaryResources.GetDouble(242)
            End If

        End If

        ' The returned object is the working copy built above, or the defaults when the point lies
        ' above the surface.
        Return soil
    End Function

    ''' <summary>
    ''' Soil properties at specific point (X,Y,Z) with parameters of EL and Y.
    ''' </summary>
    Function SoilAt_XYZ(ByRef stage As Integer, ByRef x As Double, ByRef elevation As Double,
                        ByRef section As SummaryTableBuilder.DesignSection, ByRef boring As BoringHelpers.Boring,
                        ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codes As SoilCodeDefaults.SoilCodeSet,
                        ByRef applyFactor As Boolean,
                        ByRef useEquivalent As Boolean, ByRef useSupportCodes As Boolean, ByRef nailFactors As Boolean,
                        ByRef project As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2
        ' The initial object is replaced by the BASE result in both branches.
        Dim soil As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
        ' With useEquivalent set, the layer search runs on a boring generated at x from the
        ' surface line at a resource index, instead of the caller's boring.
        If useEquivalent = False Then
            soil = SoilAt_XYZ_BASE(stage, x, elevation, section, boring, soils, codes, applyFactor, useSupportCodes, nailFactors)
        Else
            Dim equivalentBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stage, x, section, equivalentBoring, soils, project)
            soil = SoilAt_XYZ_BASE(stage, x, elevation, section, equivalentBoring, soils, codes, applyFactor, useSupportCodes, nailFactors)
        End If
        ' For the matching soil type with UseClaySVEslope, and when the stage's mode differs from
        ' this resource value, the cohesion from BASE is replaced by section.SoilSuAt_XYZ. That
        ' call receives the caller's boring in both branches.
        If soil.SoilType = BinaryResources.GetInt(0) And soil.UseClaySVEslope AndAlso section.Stages(stage).UndrainedAnalysis <> BinaryResources.GetInt(2) Then
            soil.Cohesion = section.SoilSuAt_XYZ(stage, x, elevation, section.Stages(stage), boring, soils, codes, BinaryResources.GetInt(0) <> 0, useSupportCodes, soil, section)
            ' Su profiles are applied after the slope-based cohesion, so they act on that value.
            ' The layer comes from LayerIndexAtEL on the caller's boring and must exceed the
            ' threshold, and the soil must be undrained for the stage's mode. The profiles are
            ' taken from CountryLookup.Project3D, not from the project argument.
            If section.SuProfileTags.Count > BinaryResources.GetInt(1) Then
                Dim layerIndex As Integer = SurfaceLineModule.LayerIndexAtEL(boring, elevation)
                If layerIndex > BinaryResources.GetInt(1) And soil.IsUndrainedState(section.Stages(stage).UndrainedAnalysis) Then
                    AdjustForSoilSuProfiles(soil, boring.Layers(layerIndex).SoilTypeIndex, stage, boring, section, elevation, CountryLookup.Project3D.SuProfiles)
                End If
            End If
        End If

        Return soil

    End Function

    ''' <summary>
    ''' Soil properties at specific point (X,Y, Z) with parameters of EL and Y.
    ''' </summary>
    Function SoilAt_XYZ(ByVal stage As Integer, ByVal x As Double, ByVal elevation As Double, ByRef stageSettings As StageListHelpers.StageSettings, ByRef boring As BoringHelpers.Boring,
                        ByRef soils As List(Of EarthPressure.SoilLayer2),
                        ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef applyFactor As Boolean, ByRef section As SummaryTableBuilder.DesignSection, ByRef useEquivalent As Boolean, ByRef useSupportCodes As Boolean, ByRef extraFlag As Boolean, ByRef project As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2
        ' The initial object is replaced by the BASE result in both branches; this overload passes
        ' stageSettings and the section's SuProfileTags to BASE.
        Dim soil = New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
        If useEquivalent = False Then
            soil = SoilAt_XYZ_BASE(stage, x, elevation, stageSettings, boring, soils, codes, applyFactor, useSupportCodes, section.SuProfileTags)
        Else
            Dim equivalentBoring = New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stage, x, section, equivalentBoring, soils, project)
            soil = SoilAt_XYZ_BASE(stage, x, elevation, stageSettings, equivalentBoring, soils, codes, applyFactor, useSupportCodes, section.SuProfileTags)
        End If
        ' Post-processing matches the other overload: slope-based cohesion first, then an Su
        ' profile adjustment on the layer found in the caller's boring.
        If soil.SoilType = BinaryResources.GetInt(0) And soil.UseClaySVEslope AndAlso section.Stages(stage).UndrainedAnalysis <> BinaryResources.GetInt(2) Then
            soil.Cohesion = section.SoilSuAt_XYZ(stage, x, elevation, section.Stages(stage), boring, soils, codes, BinaryResources.GetInt(0) <> 0, useSupportCodes, soil, section)

            If section.SuProfileTags.Count > BinaryResources.GetInt(1) Then
                Dim layerIndex As Integer = SurfaceLineModule.LayerIndexAtEL(boring, elevation)
                If layerIndex > BinaryResources.GetInt(1) And soil.IsUndrainedState(section.Stages(stage).UndrainedAnalysis) Then
                    AdjustForSoilSuProfiles(soil, boring.Layers(layerIndex).SoilTypeIndex, stage, boring, section, elevation, CountryLookup.Project3D.SuProfiles)
                End If
            End If
        End If
        Return soil
    End Function
    ''' <summary>
    ''' Soil properties at specific point (X,Y,Z) with parameters of EL and Y.
    ''' </summary>
    Function SoilAt_XYZ(ByRef stage As Integer, ByRef x As Double, ByRef elevation As Double,
                        ByRef stageSettings As StageListHelpers.StageSettings, ByRef boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2),
                        ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef applyFactor As Boolean,
                        ByRef section As SummaryTableBuilder.DesignSection, ByRef useEquivalent As Boolean, ByRef useSupportCodes As Boolean, ByRef extraFlag As Boolean) As EarthPressure.SoilLayer2

        ' This overload forwards with the settings of section.Stages(stage) and
        ' CountryLookup.Project3D as the project.
        Return SoilAt_XYZ(stage, x, elevation, section.Stages(stage), boring, soils, codes, applyFactor, section, useEquivalent, useSupportCodes, extraFlag, CountryLookup.Project3D)

    End Function


    ''' <summary>
    ''' Return the soil material Code for specific point (X,Y, Z).
    ''' </summary>
    Function soilIDAt_XYZ(ByVal stage As Integer, ByVal x As Double, ByVal elevation As Double,
                          ByRef stageSettings As StageListHelpers.StageSettings, ByRef boring As BoringHelpers.Boring, ByRef section As SummaryTableBuilder.DesignSection, ByRef useEquivalent As Boolean) As Integer
        ' update pseudo borings; if necessary
        Dim soilId As Integer = -1 ' default result: outside of project domain and all walls domain
        ' The -1 default is overwritten by the BASE lookup in both branches; the equivalent boring
        ' is generated with CountryLookup.Project3D.Sleeves as its soil list.
        If useEquivalent = False Then
            soilId = soilIDAt_XYZ_BASE(stage, x, elevation, stageSettings, boring)
        Else
            Dim equivalentBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stage, x, section, equivalentBoring, CountryLookup.Project3D.Sleeves, CountryLookup.Project3D)
            soilId = soilIDAt_XYZ_BASE(stage, x, elevation, stageSettings, equivalentBoring)
        End If
        Return soilId
    End Function


    ''' <summary>
    ''' Layer Index at certain point (x,y,z) SIMPLE VERSION FOR ZONE CALCULATIONS 
    ''' RETURN: -1: Layer is Not Found
    ''' </summary>
    Function LayerAt_XYZ_Simple(ByVal stage As Integer, ByVal x As Double, ByVal elevation As Double, ByRef boring As BoringHelpers.Boring, ByRef section As SummaryTableBuilder.DesignSection) As Integer

        ' When a section is given, its stage settings are used and UseCustomLineMode serves as the
        ' useEquivalent flag. Without a section, the boring's own elevation lookup is used, which
        ' ignores stage and x.
        If section IsNot Nothing Then
            Return LayerAt_XYZ(stage, x, elevation, section.Stages(stage), boring, section, section.UseCustomLineMode)
        Else

            Return boring.LayerIndexAtEL(elevation)
        End If

    End Function

    ''' <summary>
    '''Layer Index at certain point (x,y,z)
    ''' RETURN: -1: Layer is Not Found
    ''' </summary>
    Function LayerAt_XYZ(ByVal stage As Integer, ByVal x As Double, ByVal elevation As Double, ByRef section As SummaryTableBuilder.DesignSection, ByRef boring As BoringHelpers.Boring, ByRef useEquivalent As Boolean, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel) As Integer
        ' The wall is chosen by x, and the stage settings come from that wall, so the ground
        ' surface used in the layer search belongs to the wall covering the point.
        Dim wallIndex As Integer = section.GetWallIndexAtX(x)
        Dim wall As WallAnalysis.RetainingWall = section.Walls(wallIndex).MyWall
        Dim stageSettings As StageListHelpers.StageSettings = section.Walls(wallIndex).Stages(stage)
        Return LayerAt_XYZ(stage, x, elevation, stageSettings, boring, wall, section, useEquivalent, soils, project)
    End Function


    Function LayerAt_XYZ(ByVal stage As Integer, ByVal x As Double, ByVal elevation As Double, ByRef stageSettings As StageListHelpers.StageSettings, ByRef boring As BoringHelpers.Boring, ByRef wall As WallAnalysis.RetainingWall, ByRef section As SummaryTableBuilder.DesignSection, ByRef useEquivalent As Boolean, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel) As Integer
        Dim layerIndex As Integer = -1
        If Not useEquivalent Then
            ' The boring is used directly when the zone count equals the resource value or FE is
            ' in use. Otherwise zones are applied to a second boring filled by CopyTo, and the
            ' caller's boring is left out of that adjustment.
            If section.SoilZones.Count = BinaryResources.GetInt(1) Or section.UseFE Then
                layerIndex = LayerAt_XYZ_BASE(stage, x, elevation, stageSettings, boring, wall, project, BinaryResources.GetInt(1) <> 0)

            Else
                Dim zoneBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                boring.CopyTo(zoneBoring, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                ' Zone adjustment runs only when the section has more zones than the threshold.
                If section.SoilZones.Count > BinaryResources.GetInt(1) Then SoilModel.SoilZone.AdjustBoringForZones(zoneBoring, stage, x, soils, section.SoilZones)
                layerIndex = LayerAt_XYZ_BASE(stage, x, elevation, stageSettings, zoneBoring, wall, project, BinaryResources.GetInt(1) <> 0)
            End If
        Else
            ' Equivalent borings receive the same zone adjustment before the layer search.
            Dim equivalentBoring = New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stage, x, section, equivalentBoring, soils, project)
            If section.SoilZones.Count > BinaryResources.GetInt(1) Then SoilModel.SoilZone.AdjustBoringForZones(equivalentBoring, stage, x, soils, section.SoilZones)
            layerIndex = LayerAt_XYZ_BASE(stage, x, elevation, stageSettings, equivalentBoring, wall, project, BinaryResources.GetInt(1) <> 0)

        End If

        Return layerIndex
    End Function
    ''' <summary>
    ''' Layer Index at certain point (x,y,z).
    ''' </summary>
    Function LayerAt_XYZ_BASE(ByVal stage As Integer, ByVal x As Double, ByVal elevation As Double,
                              ByRef stageSettings As StageListHelpers.StageSettings, ByRef boring As BoringHelpers.Boring, ByRef wall As WallAnalysis.RetainingWall, ByRef project As CountryLookup.ProjectModel, Optional useGeneral As Boolean = False) As Integer
        Dim layerIndex As Integer = -1
        ' useGeneral is passed to the surface calculation; points above the surface keep the -1
        ' result.
        Dim surfaceY As Double = SurfaceCalculations.Y_Surface(stage, x, stageSettings, wall, project, useGeneral)
        If elevation <= surfaceY Then
            Dim foundIndex As Integer = BinaryResources.GetInt(0)
            ' The scan keeps the last layer whose EL lies above the point, as in SoilAt_XYZ_BASE.
            ' A point at or below the surface that matches no layer returns the resource default,
            ' not -1.
            For n As Integer = BinaryResources.GetInt(1) To CInt(boring.Nlayers) Step BinaryResources.GetInt(0)
                If elevation < boring.Layers(n).EL Then foundIndex = n
            Next
            layerIndex = foundIndex
        End If
        Return layerIndex
    End Function

    ''' <summary>
    ''' Layer Index at certain point (x,y,z).
    ''' </summary>
    Function LayerAt_XYZ(ByVal stage As Integer, ByVal x As Double, ByVal elevation As Double,
                         ByRef stageSettings As StageListHelpers.StageSettings, ByRef boring As BoringHelpers.Boring, ByRef section As SummaryTableBuilder.DesignSection, ByRef useEquivalent As Boolean) As Integer
        ' The result stays -1 unless the BASE lookup returns a layer.
        Dim layerIndex As Integer = -1
        If Not useEquivalent Then
            layerIndex = LayerAt_XYZ_BASE(stage, x, elevation, stageSettings, boring)
        Else
            Dim equivalentBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stage, x, section, equivalentBoring, CountryLookup.Project3D.Sleeves, CountryLookup.Project3D)
            layerIndex = LayerAt_XYZ_BASE(stage, x, elevation, stageSettings, equivalentBoring)
        End If
        Return layerIndex
    End Function
    Function LayerOCR_At_XYZ(ByVal stage As Integer, ByVal x As Double, ByVal elevation As Double,
                             ByRef stageSettings As StageListHelpers.StageSettings, ByRef boring As BoringHelpers.Boring, ByRef section As SummaryTableBuilder.DesignSection, ByRef useEquivalent As Boolean) As Integer
        ' update pseudo borings; if necessary
        Dim ocr As Double = BinaryResources.GetDouble(9) ' default result: outside of project domain and all walls domain
        ' The OCR default stands for points with no layer.
        Dim layerIndex As Integer = -1
        If Not useEquivalent Then
            layerIndex = LayerAt_XYZ_BASE(stage, x, elevation, stageSettings, boring)
            ' OCR is read just when the index reaches the threshold, so a -1 from the lookup keeps
            ' the default.
            If layerIndex >= BinaryResources.GetInt(1) Then ocr = boring.OCR(layerIndex)
        Else
            Dim equivalentBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stage, x, section, equivalentBoring, CountryLookup.Project3D.Sleeves, CountryLookup.Project3D)
            layerIndex = LayerAt_XYZ_BASE(stage, x, elevation, stageSettings, equivalentBoring)
            If layerIndex >= BinaryResources.GetInt(1) Then ocr = equivalentBoring.OCR(layerIndex)
        End If
        ' CInt rounds the OCR to the nearest integer, with halves going to the even neighbour; for
        ' example, 1.5 and 2.5 both become 2.
        Return CInt(ocr)
    End Function
    Function LayerKo_At_XYZ(ByVal stage As Integer, ByVal x As Double, ByVal elevation As Double, ByRef boring As BoringHelpers.Boring, ByRef section As SummaryTableBuilder.DesignSection, ByRef useEquivalent As Boolean, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel) As Double
        ' update pseudo borings; if necessary
        Dim ko As Double = BinaryResources.GetDouble(9) ' default result: outside of project domain and all walls domain
        Dim layerIndex As Integer = -1
        If Not useEquivalent Then
            ' This path goes through the section-based LayerAt_XYZ, so the wall at x and the
            ' soil-zone adjustment both shape the index; the useEquivalent argument there comes
            ' from BinaryResources.
            layerIndex = LayerAt_XYZ(stage, x, elevation, section, boring, BinaryResources.GetInt(1) <> 0, soils, project)
            ' Ko is read from the same boring in which the index was found, and a negative index
            ' keeps the default.
            If layerIndex >= BinaryResources.GetInt(1) Then ko = boring.Ko(layerIndex)
        Else
            Dim equivalentBoring As New BoringHelpers.Boring(BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
            section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(stage, x, section, equivalentBoring, soils, project)
            ' The equivalent boring is built here and passed into the section-based lookup, so the
            ' index and the Ko come from the same profile.
            layerIndex = LayerAt_XYZ(stage, x, elevation, section, equivalentBoring, BinaryResources.GetInt(1) <> 0, soils, project)
            If layerIndex >= BinaryResources.GetInt(1) Then ko = equivalentBoring.Ko(layerIndex)
        End If
        Return ko
    End Function
    Function SoilSuAt_XYZ(ByVal stage As Integer, ByVal x As Double, ByVal elevation As Double, ByRef stageSettings As StageListHelpers.StageSettings, ByRef boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef applyFactor As Boolean, ByRef useSupportCodes As Boolean, ByRef slopeSettings As SlopeStability2.SlopeSearchSettings, ByRef soil As EarthPressure.SoilLayer2, ByRef section As SummaryTableBuilder.DesignSection, ByRef sections As SectionModule.ConcreteSection(), ByRef project As CountryLookup.ProjectModel) As Double
        Dim waterIndex, layerIndex As Integer
        Dim porePressure, suFactor, drainedFactor As Double
        ' The result starts at the soil's cohesion and is returned unchanged when the stage's mode
        ' is 0.
        Dim result As Double = soil.Cohesion
        ' Calculate the design strength using the shear vane test correction (SVE)
        If stageSettings.UndrainedAnalysis <> 0 Then
            Dim surfaceY As Double, divisor As Double, sveValue As Double
            Dim suStage As Integer = BinaryResources.GetInt(1)
            ' Strength is evaluated at a fixed stage from BinaryResources unless the section asks
            ' for Su updates at every stage.
            If section.UpdateSuAtEveryStage Then suStage = stage
            surfaceY = SurfaceCalculations.Y_SurfaceGeneral(stage, x, section, project)
            If elevation <= surfaceY Then
                ' The water level at x comes from the stage of the wall at a resource index, and
                ' waterIndex is passed by reference into the call.
                Dim waterLevel As Double = FlowBoundaryHelpers.Water_EL(stage, x, section, waterIndex, section.Walls(BinaryResources.GetInt(1)).Stages(stage))

                ' Pore pressure is computed for points below the water level; above it,
                ' porePressure keeps its initial value.
                If elevation < waterLevel Then
                    porePressure = FlowBoundaryHelpers.Water_UatXYZ(stage, section, x, elevation, section.Walls(BinaryResources.GetInt(1)).MyWall.Y, section.ProjectInfo)
                End If
                sveValue = SurfaceCalculations.SVE(sections, suStage, x, elevation, waterLevel, porePressure, boring, BinaryResources.GetInt(0) <> 0, section.ProjectInfo.UnitSystem, soils, section, BinaryResources.GetInt(1) <> 0, section.UseCustomLineMode, codes, BinaryResources.GetInt(1) <> 0, project)
                If soil.SoilType = BinaryResources.GetInt(0) Then
                    Select Case stageSettings.UndrainedAnalysis
                        Case 0
                            result = soil.Cohesion
                        Case 1
                            ' Strength grows linearly with the SVE value divided by the section's
                            ' w, and is then clamped between a resource floor and
                            ' UndrainedShearStrength. For example, SuStart 10, slope 0.25, SVE 80
                            ' and w 1 give 30, which a strength cap of 25 reduces to 25.
                            result = soil.SuStart + soil.fClaySVEslope * sveValue / section.ProjectInfo.w
                            result = Math.Min(result, soil.UndrainedShearStrength)
                            result = Math.Max(result, BinaryResources.GetDouble(8))
                        Case 2
                            If soils.Item(boring.Layers(layerIndex).SoilTypeIndex).IsUndrained Then
                                result = soil.SuStart + soil.fClaySVEslope * sveValue / section.ProjectInfo.w
                                result = Math.Min(result, soil.UndrainedShearStrength)
                                result = Math.Max(result, BinaryResources.GetDouble(8))
                            End If
                    End Select
                End If
            End If
            ' Factor selection mirrors SoilAt_XYZ_BASE: stage codes when the same conditions hold,
            ' otherwise a jump to TestFactors.
            If stageSettings.UseMultipleCodes OrElse useSupportCodes = False Then
                If soil.UseInVariation And stageSettings.SoilCode_Use And If(stageSettings.UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1) Then
                    suFactor = SoilCodeDefaults.Columns(stageSettings.SoilCode_Index).Cases(stageSettings.SoilCode_Case).F_Su
                Else
                    GoTo TestFactors
                End If
            End If
            ' With support codes, the Su factor comes from the slope search settings and overrides
            ' the stage value.
            If useSupportCodes Then suFactor = SoilCodeDefaults.Columns(slopeSettings.SoilCode_Index).Cases(slopeSettings.SoilCode_Case).F_Su
            ' The divisor keeps this resource value unless the switch picks a factor: suFactor in
            ' mode 1, or in mode 2 when the soil IsUndrained.
            divisor = BinaryResources.GetDouble(9)
            If soils.Item(boring.Layers(layerIndex).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                Select Case stageSettings.UndrainedAnalysis
                    Case 0
                        divisor = drainedFactor
                    Case 1
                        divisor = suFactor
                    Case 2
                        If soil.IsUndrained Then
                            divisor = suFactor
                        End If
                End Select

            End If

            ' For example, a strength of 30 with a divisor of 1.4 becomes about 21.43.
            result /= divisor
            Return result

' TestFactors takes the Su factor from the codes set at a resource index and divides only when the
' soil has UseInVariation and the stage allows multiple codes; otherwise the SVE-based strength is
' returned unfactored.
TestFactors:
            If soil.UseInVariation And stageSettings.UseMultipleCodes Then
                divisor = BinaryResources.GetDouble(9)
                suFactor = codes.Cases(BinaryResources.GetInt(1)).F_Su
                If soil.SoilType = BinaryResources.GetInt(0) Then
                    Select Case stageSettings.UndrainedAnalysis
                        Case 0
                            divisor = drainedFactor
                        Case 1
                            divisor = suFactor
                        Case 2
                            If soil.IsUndrained Then
                                divisor = suFactor
                            End If
                    End Select
                Else
                    divisor = drainedFactor
                End If

                ' The result is divided once, then falls through to the shared return below.
                result /= divisor

            End If

        End If  ' .... End of Undrained analysis.
        Return result
    End Function

End Module
