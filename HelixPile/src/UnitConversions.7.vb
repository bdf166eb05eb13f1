Partial Friend Module UnitConversions

    ''' <summary>
    ''' Returns the soil properties at point (X, Y) for stage Stg_i. It clones the layer's soil,
    ''' picks strength by the stage's undrained-analysis mode, optionally adjusts it by Su profiles,
    ''' reduces it by partial factors from the soil code tables, and finally scales the angles when
    ''' AlreadyCorrectPiezos is set. A point above the ground surface gets the zeroed soil created
    ''' at the start, because every later step sits inside the surface check.
    ''' </summary>
    Public Function SoilAt_XYZ_BASE(ByRef Stg_i As Integer, ByRef X As Double, ByRef Y As Double, ByRef Stage As SummaryTableBuilder.DesignSection, ByRef Geometry As BoringHelpers.Boring, ByRef SoilColl As List(Of EarthPressure.SoilLayer2), ByRef CDS As SoilCodeDefaults.SoilCodeSet, ByRef AlreadyCorrectPiezos As Boolean, ByRef BuoyancyEnabled As Boolean, ByRef IsNAIL As Boolean) As EarthPressure.SoilLayer2
        Dim TopLayer As Integer
        Dim Y_Surface As Double
        Dim MultFact As Double
        Dim F_PL As Double
        Dim F_Fr As Double
        Dim F_C As Double
        Dim F_Su As Double
        Dim doGoOn As Boolean
        ' Callers receive this zeroed object for points above the surface; inside the soil it is
        ' replaced by the clone of the layer's soil.
        SoilAt_XYZ_BASE = New EarthPressure.SoilLayer2(False)
        SoilAt_XYZ_BASE.Cohesion = 0
        SoilAt_XYZ_BASE.FrictionAngle = 0
        SoilAt_XYZ_BASE.UnitWeightDry = 0
        SoilAt_XYZ_BASE.UnitWeightTotal = 0
        SoilAt_XYZ_BASE.Cohesion = 0
        ' A point exactly on the surface (Y equal to Y_Surface) still counts as inside the soil
        ' here.
        Y_Surface = SurfaceCalculations.Y_SurfaceGeneral(Stg_i, X, Stage)
        If (Y <= Y_Surface) Then
            TopLayer = 1
            Dim i As Integer
            ' Keeps the highest layer index whose elevation EL(i) lies above Y. For example, with
            ' EL = 10, 5, 0 and Y = 3, layers 1 and 2 match and TopLayer ends as 2. If no EL
            ' exceeds Y, layer 1 is kept.
            For i = 1 To Geometry.Nlayers()
                If Y < Geometry.EL(i) Then TopLayer = i
            Next i
            ' Starts from what Clone returns for the layer's soil entry, and every later
            ' assignment goes to that returned object.
            SoilAt_XYZ_BASE = SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).Clone(False, False)
            ' Only soils with SoilType 1 switch between drained and undrained strength; other
            ' types keep the cloned cohesion and friction angle.
            If SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).SoilType = 1 Then
                ' Mode 0 uses drained c and phi, mode 1 treats every such layer as undrained (phi
                ' = 0, c = Su), mode 2 does so only for layers flagged IsUndrained, and mode 3
                ' pairs FRu with Su. doGoOn marks the pure undrained cases, so that only they get
                ' Su-profile adjustment.
                Select Case Stage.Stages(Stg_i).UndrainedAnalysis
                    Case 0
                        SoilAt_XYZ_BASE.Cohesion = SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).Cohesion
                        SoilAt_XYZ_BASE.FrictionAngle = SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).FrictionAngle
                    Case 1
                        SoilAt_XYZ_BASE.FrictionAngle = 0
                        SoilAt_XYZ_BASE.Cohesion = SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).UndrainedShearStrength
                        doGoOn = True
                    Case 2
                        If SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).IsUndrained = True Then
                            SoilAt_XYZ_BASE.FrictionAngle = 0
                            SoilAt_XYZ_BASE.Cohesion = SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).UndrainedShearStrength
                            doGoOn = True
                        End If
                    Case 3
                        SoilAt_XYZ_BASE.FrictionAngle = SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).FRu
                        SoilAt_XYZ_BASE.Cohesion = SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).UndrainedShearStrength
                End Select
                ' Su profiles are applied only when the stage defines profile tags and an
                ' undrained strength was just assigned.
                If Stage.SuProfileTags.Count > 0 Then
                    If doGoOn = True Then
                        AdjustForSoilSuProfiles(SoilAt_XYZ_BASE, Geometry.Layers(TopLayer).SoilTypeIndex, Stg_i, Geometry, Stage, Y, CountryLookup.Project3D.SuProfiles)
                    End If
                End If
            End If
            ' Partial factors are applied in this branch when several codes are in use or buoyancy
            ' is off.
            If Stage.Stages(0).UseMultipleCodes = True Or BuoyancyEnabled = False Then
                ' Factors are loaded from SoilCodeDefaults by the stage's code index and case,
                ' only for soils flagged UseInVariation when the stage uses a soil code and a
                ' single code.
                If SoilAt_XYZ_BASE.UseInVariation = True And Stage.Stages(Stg_i).SoilCode_Use = True And Stage.Stages(0).UseMultipleCodes = False Then
                    F_PL = 0.0
                    F_C = 0.0
                    F_Fr = 0.0
                    F_Su = 0.0
                    MultFact = 0.0
                    ' Nail analyses read the nail-specific friction, cohesion and Su factors; the
                    ' PL factor comes from the same F_PL entry in both paths.
                    If IsNAIL = False Then
                        F_Fr = SoilCodeDefaults.Columns(Stage.Stages(Stg_i).SoilCode_Index).Cases(Stage.Stages(Stg_i).SoilCode_Case).F_Fr
                        F_C = SoilCodeDefaults.Columns(Stage.Stages(Stg_i).SoilCode_Index).Cases(Stage.Stages(Stg_i).SoilCode_Case).F_C
                        F_Su = SoilCodeDefaults.Columns(Stage.Stages(Stg_i).SoilCode_Index).Cases(Stage.Stages(Stg_i).SoilCode_Case).F_Su
                        F_PL = SoilCodeDefaults.Columns(Stage.Stages(Stg_i).SoilCode_Index).Cases(Stage.Stages(Stg_i).SoilCode_Case).F_PL
                    Else
                        F_Fr = SoilCodeDefaults.Columns(Stage.Stages(Stg_i).SoilCode_Index).Cases(Stage.Stages(Stg_i).SoilCode_Case).F_FrNailM
                        F_C = SoilCodeDefaults.Columns(Stage.Stages(Stg_i).SoilCode_Index).Cases(Stage.Stages(Stg_i).SoilCode_Case).F_CnailM
                        F_Su = SoilCodeDefaults.Columns(Stage.Stages(Stg_i).SoilCode_Index).Cases(Stage.Stages(Stg_i).SoilCode_Case).F_SuNailM
                        F_PL = SoilCodeDefaults.Columns(Stage.Stages(Stg_i).SoilCode_Index).Cases(Stage.Stages(Stg_i).SoilCode_Case).F_PL
                    End If
                End If
                ' MultFact, the divisor for cohesion, follows stage 0's undrained mode: F_C for
                ' drained strength, F_Su when the cohesion holds Su.
                If SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).SoilType = 1 Then
                    Select Case Stage.Stages(0).UndrainedAnalysis
                        Case 0
                            MultFact = F_C
                        Case 1
                            MultFact = F_Su
                        Case 2
                            If SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).IsUndrained = True Then
                                MultFact = F_Su
                            End If
                    End Select
                    ' Friction is factored on its tangent: phi_d = atan(tan(phi) / F_Fr). For
                    ' example, phi = 30 degrees and F_Fr = 1.25 give tan 30 = 0.577, 0.577 / 1.25
                    ' = 0.462 and phi_d = 24.8 degrees.
                    SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                    SoilAt_XYZ_BASE.FRpeak = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRpeak * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                Else
                    ' For other soil types, both the constant-volume and peak angles are derived
                    ' from the unfactored FrictionAngle, so these lines must run before
                    ' FrictionAngle itself is reduced.
                    MultFact = F_C
                    SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                    SoilAt_XYZ_BASE.FRpeak = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                End If
                ' FrictionAngle is reduced last, so the angle lines above still read its original
                ' value.
                SoilAt_XYZ_BASE.FrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                ' Example: c = 20 with MultFact = 1.25 gives 16.
                SoilAt_XYZ_BASE.Cohesion = SoilAt_XYZ_BASE.Cohesion / MultFact
                ' PL is divided by its own factor only in this single-code branch.
                SoilAt_XYZ_BASE.PL = SoilAt_XYZ_BASE.PL / F_PL
            Else
                ' This branch takes its factors from the first case of the supplied code set CDS
                ' instead of the global tables.
                If SoilAt_XYZ_BASE.UseInVariation = True And Stage.Stages(0).UseMultipleCodes = True Then
                    F_PL = 0.0
                    F_C = 0.0
                    F_Fr = 0.0
                    F_Su = 0.0
                    MultFact = 0.0
                    If IsNAIL = False Then
                        F_Fr = CDS.Cases(0).F_Fr
                        F_C = CDS.Cases(0).F_C
                        F_Su = CDS.Cases(0).F_Su
                    Else
                        F_Fr = CDS.Cases(0).F_FrNailM
                        F_C = CDS.Cases(0).F_CnailM
                        F_Su = CDS.Cases(0).F_SuNailM
                    End If
                    If SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).SoilType = 1 Then
                        Select Case Stage.Stages(0).UndrainedAnalysis
                            Case 0
                                MultFact = F_C
                            Case 1
                                MultFact = F_Su
                            Case 2
                                If SoilColl(Geometry.Layers(TopLayer).SoilTypeIndex).IsUndrained = True Then
                                    MultFact = F_Su
                                End If
                        End Select
                        SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                        SoilAt_XYZ_BASE.FRpeak = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRpeak * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                    Else
                        MultFact = F_C
                        SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                        SoilAt_XYZ_BASE.FRpeak = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                    End If
                    SoilAt_XYZ_BASE.FrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                    SoilAt_XYZ_BASE.Cohesion = SoilAt_XYZ_BASE.Cohesion / MultFact
                End If
            End If
            ' The three friction angles are multiplied by one constant from BinaryResources after
            ' factoring, so the tangent reductions act on the unscaled angles.
            If AlreadyCorrectPiezos = True Then
                SoilAt_XYZ_BASE.FrictionAngle *= BinaryResources.GetDouble(242)
                SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle *= BinaryResources.GetDouble(242)
                SoilAt_XYZ_BASE.FRpeak *= BinaryResources.GetDouble(242)
            End If
        End If
        Return SoilAt_XYZ_BASE
    End Function

    ''' <summary>
    ''' Overload for a StageSettings object that describes one stage directly. It uses the same
    ''' layer search and strength selection, but the surface ignores walls, the soil is resolved
    ''' through MyLayerIndex, Su profiles are driven by CorrectedTags, and no nail or PL factors are
    ''' applied. Unlike the first overload, the factoring and AlreadyCorrectPiezos scaling sit after
    ''' the surface check, so they run for points above the surface too.
    ''' </summary>
    Public Function SoilAt_XYZ_BASE(ByVal Stg_i As Integer, ByVal X As Double, ByVal Y As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef Geometry As BoringHelpers.Boring, ByRef SoilColl As List(Of EarthPressure.SoilLayer2), ByRef CDS As SoilCodeDefaults.SoilCodeSet, ByRef AlreadyCorrectPiezos As Boolean, ByRef BuoyancyEnabled As Boolean, ByRef CorrectedTags As List(Of String)) As EarthPressure.SoilLayer2
        Dim TopLayer As Integer
        Dim Y_Surface As Double
        Dim MultFact As Double
        Dim F_Fr As Double
        Dim F_C As Double
        Dim F_Su As Double
        Dim doGoOn As Boolean
        SoilAt_XYZ_BASE = New EarthPressure.SoilLayer2(False)
        SoilAt_XYZ_BASE.Cohesion = 0
        SoilAt_XYZ_BASE.FrictionAngle = 0
        SoilAt_XYZ_BASE.UnitWeightDry = 0
        SoilAt_XYZ_BASE.UnitWeightTotal = 0
        ' Y equal to the wall-free surface still counts as soil.
        Y_Surface = SurfaceCalculations.Y_SurfaceNoWalls(Stg_i, X, Stage)
        If (Y <= Y_Surface) Then
            TopLayer = 1
            ' A point at or above the first layer's elevation stays in layer 1 without scanning.
            ' Otherwise the scan starts at index 0, so layer 0 is returned when EL(0) is the only
            ' elevation above Y.
            If Y >= Geometry.EL(1) Then
            Else
                Dim i As Integer
                For i = 0 To Geometry.Nlayers()
                    If Y < Geometry.EL(i) Then TopLayer = i
                Next i
            End If

            ' The soil is found through MyLayerIndex rather than through the layer's SoilTypeIndex
            ' used by the first overload.
            SoilAt_XYZ_BASE = SoilColl(Geometry.MyLayerIndex(TopLayer)).Clone(False, False)
            If SoilColl(Geometry.MyLayerIndex(TopLayer)).SoilType = 1 Then
                ' Modes 0 to 2 mean the same as in the first overload; any other mode, such as 3,
                ' leaves the cloned cohesion and friction.
                Select Case Stage.UndrainedAnalysis
                    Case 0
                        SoilAt_XYZ_BASE.Cohesion = SoilColl(Geometry.MyLayerIndex(TopLayer)).Cohesion
                        SoilAt_XYZ_BASE.FrictionAngle = SoilColl(Geometry.MyLayerIndex(TopLayer)).FrictionAngle
                    Case 1
                        SoilAt_XYZ_BASE.FrictionAngle = 0
                        SoilAt_XYZ_BASE.Cohesion = SoilColl(Geometry.MyLayerIndex(TopLayer)).UndrainedShearStrength
                        doGoOn = True
                    Case 2
                        If SoilColl(Geometry.MyLayerIndex(TopLayer)).IsUndrained = True Then
                            SoilAt_XYZ_BASE.FrictionAngle = 0
                            SoilAt_XYZ_BASE.Cohesion = SoilColl(Geometry.MyLayerIndex(TopLayer)).UndrainedShearStrength
                            doGoOn = True
                        End If
                End Select
                ' CorrectedTags may be Nothing; this check keeps Count from being read on it.
                If Not CorrectedTags Is Nothing Then
                    If CorrectedTags.Count > 0 Then
                        If doGoOn = True Then
                            AdjustForSoilSuProfiles(SoilAt_XYZ_BASE, Geometry.Layers(TopLayer).SoilTypeIndex, Stg_i, Geometry, CorrectedTags, Y, CountryLookup.Project3D.SuProfiles)
                        End If
                    End If
                End If
            End If
        End If
        ' Same branch rules as the first overload, but read from this stage's own settings instead
        ' of Stages(0) and Stages(Stg_i).
        If Stage.UseMultipleCodes = True Or BuoyancyEnabled = False Then
            If SoilAt_XYZ_BASE.UseInVariation = True And Stage.SoilCode_Use = True And Stage.UseMultipleCodes = False Then
                F_C = 0.0
                F_Fr = 0.0
                F_Su = 0.0
                MultFact = 0.0
                F_Fr = SoilCodeDefaults.Columns(Stage.SoilCode_Index).Cases(Stage.SoilCode_Case).F_Fr
                F_C = SoilCodeDefaults.Columns(Stage.SoilCode_Index).Cases(Stage.SoilCode_Case).F_C
                F_Su = SoilCodeDefaults.Columns(Stage.SoilCode_Index).Cases(Stage.SoilCode_Case).F_Su
            End If
            If SoilColl(Geometry.MyLayerIndex(TopLayer)).SoilType = 1 Then
                Select Case Stage.UndrainedAnalysis
                    Case 0
                        MultFact = F_C
                    Case 1
                        MultFact = F_Su
                    Case 2
                        If SoilColl(Geometry.MyLayerIndex(TopLayer)).IsUndrained = True Then
                            MultFact = F_Su
                        End If
                End Select
                SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                SoilAt_XYZ_BASE.FRpeak = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRpeak * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
            Else
                MultFact = F_C
                SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                SoilAt_XYZ_BASE.FRpeak = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
            End If
            SoilAt_XYZ_BASE.FrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
            SoilAt_XYZ_BASE.Cohesion = SoilAt_XYZ_BASE.Cohesion / MultFact
        Else
            If SoilAt_XYZ_BASE.UseInVariation = True And Stage.UseMultipleCodes = True Then
                F_C = 0.0
                F_Fr = 0.0
                F_Su = 0.0
                MultFact = 0.0
                F_Fr = CDS.Cases(0).F_Fr
                F_C = CDS.Cases(0).F_C
                F_Su = CDS.Cases(0).F_Su
                If SoilColl(Geometry.MyLayerIndex(TopLayer)).SoilType = 1 Then
                    Select Case Stage.UndrainedAnalysis
                        Case 0
                            MultFact = F_C
                        Case 1
                            MultFact = F_Su
                        Case 2
                            If SoilColl(Geometry.MyLayerIndex(TopLayer)).IsUndrained = True Then
                                MultFact = F_Su
                            End If
                    End Select
                    SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                    SoilAt_XYZ_BASE.FRpeak = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FRpeak * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                Else
                    MultFact = F_C
                End If
                SoilAt_XYZ_BASE.FrictionAngle = Math.Atan(Math.Tan(SoilAt_XYZ_BASE.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                SoilAt_XYZ_BASE.Cohesion = SoilAt_XYZ_BASE.Cohesion / MultFact
            End If
        End If

        ' Scaling comes after factoring, as in the first overload.
        If AlreadyCorrectPiezos = True Then
            SoilAt_XYZ_BASE.FrictionAngle *= BinaryResources.GetDouble(242)
            SoilAt_XYZ_BASE.ConstantVolumeFrictionAngle *= BinaryResources.GetDouble(242)
            SoilAt_XYZ_BASE.FRpeak *= BinaryResources.GetDouble(242)
        End If
    End Function

    ''' <summary>
    ''' Applies the stage's strength mode and code factors to a soil given directly in Stry, with no
    ''' position or layer lookup. Here the factored branch is chosen by UseMultipleCodes or a
    ''' non-nail analysis rather than by buoyancy.
    ''' </summary>
    Public Function SoilAt_Stage(ByRef stage As StageListHelpers.StageSettings, ByRef Geometry As BoringHelpers.Boring, ByRef cds As SoilCodeDefaults.SoilCodeSet, ByRef AlreadyCorrectPiezos As Boolean, ByRef IsNAIL As Boolean, ByRef Stry As EarthPressure.SoilLayer2) As EarthPressure.SoilLayer2
        Dim MultFact As Double
        Dim F_Fr As Double
        Dim F_C As Double
        Dim F_Su As Double
        SoilAt_Stage = New EarthPressure.SoilLayer2(False)
        SoilAt_Stage.Cohesion = 0
        SoilAt_Stage.FrictionAngle = 0
        SoilAt_Stage.UnitWeightDry = 0
        SoilAt_Stage.UnitWeightTotal = 0
        ' The object returned by Clone replaces the zeroed object above, so those zero defaults do
        ' not reach the caller.
        SoilAt_Stage = Stry.Clone(False, False)
        ' Mode handling is the same as in SoilAt_XYZ_BASE, but no Su-profile adjustment is made
        ' here.
        If Stry.SoilType = 1 Then

            Select Case stage.UndrainedAnalysis
                Case 0
                    SoilAt_Stage.Cohesion = Stry.Cohesion
                    SoilAt_Stage.FrictionAngle = Stry.FrictionAngle
                Case 1
                    SoilAt_Stage.FrictionAngle = 0
                    SoilAt_Stage.Cohesion = Stry.UndrainedShearStrength
                Case 2
                    If Stry.IsUndrained = True Then
                        SoilAt_Stage.FrictionAngle = 0
                        SoilAt_Stage.Cohesion = Stry.UndrainedShearStrength
                    End If
            End Select
        End If
        If stage.UseMultipleCodes = True Or IsNAIL = False Then
            ' Factors come from the global code tables by the stage's index and case, under the
            ' same UseInVariation and single-code conditions.
            If SoilAt_Stage.UseInVariation = True And stage.SoilCode_Use = True And stage.UseMultipleCodes = False Then
                F_C = 0.0
                F_Fr = 0.0
                F_Su = 0.0
                MultFact = 0.0
                F_Fr = SoilCodeDefaults.Columns(stage.SoilCode_Index).Cases(stage.SoilCode_Case).F_Fr
                F_C = SoilCodeDefaults.Columns(stage.SoilCode_Index).Cases(stage.SoilCode_Case).F_C
                F_Su = SoilCodeDefaults.Columns(stage.SoilCode_Index).Cases(stage.SoilCode_Case).F_Su
            End If
            If Stry.SoilType = 1 Then
                Select Case stage.UndrainedAnalysis
                    Case 0
                        MultFact = F_C
                    Case 1
                        MultFact = F_Su
                    Case 2
                        If Stry.IsUndrained = True Then
                            MultFact = F_Su
                        End If
                End Select
                SoilAt_Stage.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_Stage.ConstantVolumeFrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                SoilAt_Stage.FRpeak = Math.Atan(Math.Tan(SoilAt_Stage.FRpeak * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
            Else
                ' As in the position-based methods, non-type-1 soils derive both constant-volume
                ' and peak angles from the unreduced FrictionAngle before it is reduced.
                MultFact = F_C
                SoilAt_Stage.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_Stage.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                SoilAt_Stage.FRpeak = Math.Atan(Math.Tan(SoilAt_Stage.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
            End If
            SoilAt_Stage.FrictionAngle = Math.Atan(Math.Tan(SoilAt_Stage.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
            SoilAt_Stage.Cohesion = SoilAt_Stage.Cohesion / MultFact
        Else
            If SoilAt_Stage.UseInVariation = True And stage.UseMultipleCodes = True Then

                F_C = 0.0
                F_Fr = 0.0
                F_Su = 0.0
                MultFact = 0.0
                F_Fr = cds.Cases(0).F_Fr
                F_C = cds.Cases(0).F_C
                F_Su = cds.Cases(0).F_Su
                If Stry.SoilType = 1 Then
                    Select Case stage.UndrainedAnalysis
                        Case 0
                            MultFact = F_C
                        Case 1
                            MultFact = F_Su
                        Case 2
                            If Stry.IsUndrained = True Then
                                MultFact = F_Su
                            End If
                    End Select
                    SoilAt_Stage.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(SoilAt_Stage.ConstantVolumeFrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                    SoilAt_Stage.FRpeak = Math.Atan(Math.Tan(SoilAt_Stage.FRpeak * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                Else
                    MultFact = F_C
                End If
                SoilAt_Stage.FrictionAngle = Math.Atan(Math.Tan(SoilAt_Stage.FrictionAngle * Math.PI / 180.0) / F_Fr) * 180.0 / Math.PI
                SoilAt_Stage.Cohesion = SoilAt_Stage.Cohesion / MultFact
            End If
        End If

        ' Same resource scaling of the three angles as in the position-based overloads.
        If AlreadyCorrectPiezos = True Then
            SoilAt_Stage.FrictionAngle *= BinaryResources.GetDouble(242)
            SoilAt_Stage.ConstantVolumeFrictionAngle *= BinaryResources.GetDouble(242)
            SoilAt_Stage.FRpeak *= BinaryResources.GetDouble(242)
        End If
    End Function

    ''' <summary>
    ''' Returns the index of the layer containing (X, Y) for the stage, or -1 when the point is not
    ''' strictly below the wall-free surface. A point exactly on the surface gives -1 here, although
    ''' SoilAt_XYZ_BASE treats it as soil. The scan starts at index 0 and keeps the highest index
    ''' whose EL lies above Y, defaulting to 1.
    ''' </summary>
    Public Function LayerAt_XYZ_BASE(ByVal Stg_i As Integer, ByVal X As Double, ByVal Y As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef Geometry As BoringHelpers.Boring) As Integer
        Dim TopLayer As Integer
        Dim Y_Surface As Double
        LayerAt_XYZ_BASE = -1
        Dim i As Integer
        Y_Surface = SurfaceCalculations.Y_SurfaceNoWalls(Stg_i, X, Stage)
        If (Y < Y_Surface) Then
            TopLayer = 1
            For i = 0 To Geometry.Nlayers()
                If Y < Geometry.EL(i) Then TopLayer = i
            Next i

            LayerAt_XYZ_BASE = TopLayer
        End If
    End Function

    ''' <summary>
    ''' Same search as LayerAt_XYZ_BASE, but returns the layer's SoilTypeIndex, the index used into
    ''' the soil collection, or -1 at or above the surface.
    ''' </summary>
    Public Function soilIDAt_XYZ_BASE(ByVal Stg_i As Integer, ByVal X As Double, ByVal Y As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef Geometry As BoringHelpers.Boring) As Integer

        Dim TopLayer As Integer
        Dim Y_Surface As Double
        soilIDAt_XYZ_BASE = -1
        Dim i As Integer
        Y_Surface = SurfaceCalculations.Y_SurfaceNoWalls(Stg_i, X, Stage)
        If (Y < Y_Surface) Then
            TopLayer = 1
            For i = 0 To Geometry.Nlayers()
                If Y < Geometry.EL(i) Then TopLayer = i
            Next i
            soilIDAt_XYZ_BASE = Geometry.Layers(TopLayer).SoilTypeIndex
        End If
    End Function

    ''' <summary>
    ''' Rewrites ss in place so that every occurrence of the separator XC becomes the current
    ''' culture's decimal separator.
    ''' </summary>
    Public Sub Smart_DecimalStringReplace(ByRef ss As String, ByRef XC As String)
        ' Formatting 1.1 with the current culture yields "1.1" or "1,1", so the character at index
        ' 1 is the separator in use.
        Dim s As String = 1.1.ToString
        s = s.Substring(1, 1)
        ' Example: in a comma culture, XC = "." turns "2.5" into "2,5". When XC already equals the
        ' culture separator, ss is left unchanged.
        If s = XC Then Exit Sub 'no need to replace
        ss = ss.Replace(XC, s)

        ss = ss
    End Sub

    ''' <summary>
    ''' Detects which decimal mark a number string uses. "." wins if present (so "1,234.5" gives
    ''' "."), otherwise "," is returned if present, and a string with neither is returned unchanged.
    ''' If ss is Nothing, both IndexOf calls throw and are caught, and Nothing is returned.
    ''' </summary>
    Public Function Return_DecimalString(ByRef ss As String) As String
        Dim s As String = ss
        Try
            If ss.IndexOf(".") >= 0 Then
                s = "."
                Return s
            End If
        Catch ex As Exception

        End Try
        Try
            If ss.IndexOf(",") >= 0 Then
                s = ","
            End If
        Catch ex As Exception

        End Try
        Return s
    End Function

    ''' <summary>
    ''' Returns the character at index 1 of a resource value formatted with the current culture.
    ''' That character is the decimal separator only when the value prints as one digit followed by
    ''' a fraction.
    ''' </summary>
    Public Function Return_CurrentDecimal() As String
        Dim c As Double = BinaryResources.GetDouble(16)
        Return c.ToString().Substring(1, 1)
    End Function

    ''' <summary>
    ''' Splits sText on Delimeter into X and Y, plus Z when return3D is set, converting each piece
    ''' to Double through implicit string conversion. Returns True only when every piece converts; a
    ''' missing delimiter makes Substring throw, which is caught and leaves False. Because the
    ''' arguments are ByRef and assigned in order, X or Y can already hold new values when a later
    ''' piece fails.
    ''' </summary>
    Public Function TEXT_ToCoordinates(ByRef sText As String, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef Delimeter As String, ByVal return3D As Boolean, ByRef correctDecimal As Boolean) As Boolean
        Dim firstDelimeterIndex As Integer
        Dim secondDelimeterIndex As Integer
        Dim SearchIndex As Integer
        TEXT_ToCoordinates = False
        Try
            firstDelimeterIndex = sText.IndexOf(Delimeter, 0)
            ' In 2D, X is the text before the first delimiter and Y is everything after it, so
            ' "3;7" with ";" gives X = 3 and Y = 7. A third value after another delimiter would
            ' end up in Y and fail conversion.
            If return3D = False Then
                SearchIndex = sText.Length()

                X = sText.Substring(0, firstDelimeterIndex) 'maybe sure to return any point(without z)
                Y = sText.Substring(firstDelimeterIndex + 1, SearchIndex - firstDelimeterIndex - 1)
                TEXT_ToCoordinates = True
            Else
                'maybe sure to return any point(including z)
                secondDelimeterIndex = sText.IndexOf(Delimeter, firstDelimeterIndex + 1)
                ' In 3D, the second delimiter is searched after the first, so "1;2;3" gives X = 1,
                ' Y = 2, Z = 3.
                SearchIndex = sText.Length()
                X = sText.Substring(0, firstDelimeterIndex)
                Y = sText.Substring(firstDelimeterIndex + 1, secondDelimeterIndex - firstDelimeterIndex - 1)
                Z = sText.Substring(secondDelimeterIndex + 1, SearchIndex - secondDelimeterIndex - 1)
                TEXT_ToCoordinates = True
            End If
        Catch ex As Exception
        End Try
        ' On failure, one retry is made with an alternative delimiter from TextDecoder, passing
        ' correctDecimal False so the retry cannot recurse again. No retry happens when that
        ' alternative is the delimiter already used.
        If TEXT_ToCoordinates = False And correctDecimal = True Then
            If Not Delimeter = TextDecoder.Decode("", 63121) Then
                TEXT_ToCoordinates = TEXT_ToCoordinates(sText, X, Y, Z, TextDecoder.Decode("", 63121), return3D, False)
            End If
        End If
    End Function


    ''' <summary>
    ''' Returns NewValue unless it differs from OldValue and the user answers Yes in the modal
    ''' prompt, in which case OldValue is returned. Equal values return at once without a prompt;
    ''' otherwise the call waits until the message box is answered.
    ''' </summary>
    Public Function TEXT_ReturnParameterWhenDifferent(ByRef NewValue As Double, ByRef OldValue As Double, ByRef ParameterName As String, ByRef Units As String) As Double
        Dim sString As String
        Dim sSource As String
        TEXT_ReturnParameterWhenDifferent = NewValue
        If Not OldValue = NewValue Then
            sSource = AppTitle & " - Read parameter"
            sString = "Materials at position " & ParameterName & "=" & NewValue & vbNewLine & "WITH DIFFERENT VALUES IN UNIT OF " & Units & "!!!"
            sString = sString & vbNewLine & "COLLIDE WITH " & vbNewLine & "Previously defined Materials (sway) at same line with " & ParameterName & "=" & OldValue & vbNewLine & "WITH DIFFERENT VALUES IN UNIT OF " & Units & "!!!"
            sString = sString & vbNewLine & ParameterName & " Values at position 2" & vbNewLine & "WILL REPLACE Values at position 1" & vbNewLine & vbNewLine & "Continue?????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????????"
            ' Yes returns OldValue; No leaves NewValue as the result.
            If MsgBox(sString, MsgBoxStyle.YesNo, sSource) = MsgBoxResult.Yes Then TEXT_ReturnParameterWhenDifferent = OldValue
        End If
        Return TEXT_ReturnParameterWhenDifferent
    End Function

    ''' <summary>
    ''' Returns True when none of the 18 module-level DrawButton flags is set, and False when any
    ''' is. That result is then ORed with DeepCommandManager.IsDrawButtonPushed(), so True also
    ''' comes back whenever the manager reports a pushed button. No return type is declared, so the
    ''' Boolean is returned as Object.
    ''' </summary>
    Public Function DrawButtonsArePushed()
        DrawButtonsArePushed = True
        If DrawButton1Pushed = True Then DrawButtonsArePushed = False
        If DrawButton2Pushed = True Then DrawButtonsArePushed = False
        If DrawButton3Pushed = True Then DrawButtonsArePushed = False
        If DrawButton4Pushed = True Then DrawButtonsArePushed = False
        If DrawButton5Pushed = True Then DrawButtonsArePushed = False
        If DrawButton6Pushed = True Then DrawButtonsArePushed = False
        If DrawButton7Pushed = True Then DrawButtonsArePushed = False
        If DrawButton8Pushed = True Then DrawButtonsArePushed = False
        If DrawButton9Pushed = True Then DrawButtonsArePushed = False
        If DrawButton10Pushed = True Then DrawButtonsArePushed = False
        If DrawButton11Pushed = True Then DrawButtonsArePushed = False
        If DrawButton12Pushed = True Then DrawButtonsArePushed = False
        If DrawButton13Pushed = True Then DrawButtonsArePushed = False
        If DrawButton14Pushed = True Then DrawButtonsArePushed = False
        If DrawButton15Pushed = True Then DrawButtonsArePushed = False
        If DrawButton16Pushed = True Then DrawButtonsArePushed = False
        If DrawButton17Pushed = True Then DrawButtonsArePushed = False
        If DrawButton18Pushed = True Then DrawButtonsArePushed = False

        DrawButtonsArePushed = DrawButtonsArePushed Or HelixPile.DeepCommandManager.IsDrawButtonPushed()
    End Function

    ''' <summary>
    ''' Computes a drawing scale for the loads of stage Stg_i. It finds the largest horizontal and
    ''' vertical load magnitudes among line loads and anchors (when DeterminePrimaryLoadsScale is
    ''' set) and surcharges (when DetermineSurchargeLoadsScale is set). It then returns the smaller
    ''' of the width-based and height-based pixel-per-load ratios.
    ''' </summary>
    Public Function DetermineLoadDrawingScale(ByRef Stg_i As Integer, ByRef Stage As SummaryTableBuilder.DesignSection, ByRef GMap As GraphDrawing2.GraphSettings, ByRef DeterminePrimaryLoadsScale As Boolean, ByRef DetermineSurchargeLoadsScale As Boolean) As Double
        ' Max and Min start at zero, so MaxX and MaxZ are never negative and MinX and MinZ are
        ' never positive.
        Dim MaxX As Double
        Dim MaxZ As Double
        Dim MinX As Double
        Dim MinZ As Double
        Dim i As Integer
        If DeterminePrimaryLoadsScale = True Then

            ' A failure inside any of these loops is swallowed: extremes gathered before it are
            ' kept, and the later collections are still scanned.
            Try
                For i = 0 To Stage.LineLoads.Count - 1
                    MaxX = Math.Max(MaxX, Stage.LineLoads(i).PxLoads(Stg_i))
                    MaxZ = Math.Max(MaxZ, Stage.LineLoads(i).PzLoads(Stg_i))
                    MinX = Math.Min(MinX, Stage.LineLoads(i).PxLoads(Stg_i))
                    MinZ = Math.Min(MinZ, Stage.LineLoads(i).PzLoads(Stg_i))
                Next i
            Catch ex As Exception

            End Try
            If DeterminePrimaryLoadsScale = True Then
                Try
                    For i = 0 To Stage.Anchors3.Count - 1
                        ' For anchors, the maxima come from the primary loads and the minima from
                        ' the secondary loads.
                        MaxX = Math.Max(MaxX, Stage.Anchors3(i).MyLoads.HorizontalXPrimary(Stg_i))
                        MaxZ = Math.Max(MaxZ, Stage.Anchors3(i).MyLoads.AxialPrimary(Stg_i))
                        MinX = Math.Min(MinX, Stage.Anchors3(i).MyLoads.HorizontalXSecondary(Stg_i))
                        MinZ = Math.Min(MinZ, Stage.Anchors3(i).MyLoads.AxialSecondary(Stg_i))
                    Next i
                Catch ex As Exception

                End Try
            End If
        End If
        If DetermineSurchargeLoadsScale = True Then
            Try
                ' Each surcharge contributes both its qX1/qZ1 and its qX2/qZ2 values.
                For i = 0 To Stage.Surcharges.Count - 1
                    MaxX = Math.Max(MaxX, Stage.Surcharges(i).Stages(Stg_i).qX1)
                    MaxZ = Math.Max(MaxZ, Stage.Surcharges(i).Stages(Stg_i).qZ1)
                    MinX = Math.Min(MinX, Stage.Surcharges(i).Stages(Stg_i).qX1)
                    MinZ = Math.Min(MinZ, Stage.Surcharges(i).Stages(Stg_i).qZ1)
                    MaxX = Math.Max(MaxX, Stage.Surcharges(i).Stages(Stg_i).qX2)
                    MaxZ = Math.Max(MaxZ, Stage.Surcharges(i).Stages(Stg_i).qZ2)
                    MinX = Math.Min(MinX, Stage.Surcharges(i).Stages(Stg_i).qX2)
                    MinZ = Math.Min(MinZ, Stage.Surcharges(i).Stages(Stg_i).qZ2)
                Next i
            Catch ex As Exception

            End Try
        End If
        ' Folds negative loads into one magnitude per direction: loads from -120 to 80 give MaxX =
        ' max(80, 120) = 120.
        MaxX = Math.Max(MaxX, Math.Abs(MinX))
        MaxZ = Math.Max(MaxZ, Math.Abs(MinZ))
        ' Each magnitude is floored at a resource constant, so it cannot fall below that value.
        MaxX = Math.Max(MaxX, BinaryResources.GetDouble(9))
        MaxZ = Math.Max(MaxZ, BinaryResources.GetDouble(9))
        ' W and H are the plotted ranges converted to pixels through the graph's scale factors and
        ' rounded to Integer by CInt.
        Dim W As Integer = CInt(GMap.XScale * (GMap.Xmax - GMap.Xmin))
        Dim H As Integer = CInt(GMap.YScale * (GMap.Ymax - GMap.Ymin))
        ' Each ratio is the available extent times a resource factor divided by the largest load.
        ' Taking the smaller ratio means loads drawn at that scale fit in both directions.
        Dim KX1 As Double = W * BinaryResources.GetDouble(69) / MaxX
        Dim KX2 As Double = H * BinaryResources.GetDouble(16) / MaxZ
        DetermineLoadDrawingScale = Math.Min(KX1, KX2)
    End Function

End Module
