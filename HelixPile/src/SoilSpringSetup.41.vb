Partial Module SoilSpringSetup

    ''' <summary>
    ''' Derives one spring's strength at elevation Z from a CPT sounding and writes it back into
    ''' SoilSpringProperites_i for column cptprofile_top. A copy of the spring's soil layer is
    ''' adjusted at the sounding depth. The adjusted friction angle goes back into the VoidRatio
    ''' slot and the cohesion into the Cohesion slot. The first design case's partial factors are
    ''' then applied: F_Fr to friction, F_Su to type 1 soil and F_C to the others. The VoidRatio
    ''' slot is read as a friction angle on entry and holds the factored friction angle on exit.
    ''' </summary>
    Public Sub Setup_SoilSpringStrengthCPT(ByRef Z As Double, _
                                           ByRef YSurface As Double, _
                                           ByRef SoilSpringProperites_i As SoilData2, _
                                           ByRef cptprofile As CptSounding, _
                                           ByRef cptprofile_top As Integer, _
                                           ByRef LeftPressureData_LevelI As SoilModule.SoilSample, _
                                           ByRef DesignCodes As SoilCodeSet, _
                                           ByRef K0 As Double, _
                                           ByRef KasFlag As Boolean, _
                                           ByRef parent_hp As ProjectInfoHelper.ProjectInfo2, _
                                           ByRef psfactor As Double, _
                                           ByRef Soils_i As List(Of EarthPressure.SoilLayer2), _
                                           ByRef BasePro As StageSettings)

        Dim depth As Double, YZZ As Integer
        Dim soildat As EarthPressure.SoilLayer2


        ' Depth is taken as Z minus YSurface, so Z = 8.5 with YSurface = 2 looks up the log at
        ' depth 6.5.
        depth = Z - YSurface
        ' A negative index from FindIndexAtDepth means no usable log point, and the first exit
        ' condition below then leaves the spring unchanged.
        YZZ = cptprofile.FindIndexAtDepth(depth)

        'EXIT Conditions
        If YZZ < 0 Then Exit Sub
        ' A log point whose SBTn is below 1 is also skipped, so the spring keeps whatever friction
        ' and cohesion it already had.
        If cptprofile.LogPoints(YZZ).SBTn < 1 Then Exit Sub

        ' The layer referenced by the spring's SoilIndex is copied into a fresh SoilLayer2. Only
        ' that copy is handed to AdjustSoilAtDepth, so this method writes nothing back into
        ' Soils_i.
        soildat = New EarthPressure.SoilLayer2(False)
        Soils_i(SoilSpringProperites_i.SoilIndex(cptprofile_top)).CopyTo(soildat, False, False)

        ' The copy's friction angle is seeded from the spring's VoidRatio slot, not from the
        ' layer. When KasFlag is False it is scaled by one resource factor before the adjustment,
        ' and the result is scaled by a different resource factor afterwards.
        soildat.FrictionAngle = SoilSpringProperites_i.VoidRatio(cptprofile_top)
        If Not KasFlag Then
            soildat.FrictionAngle *= BinaryResources.GetDouble(194)
        End If
        soildat.Cohesion = SoilSpringProperites_i.Cohesion(cptprofile_top)
        ' Cohesion and UndrainedShearStrength of the copy both start from the spring's current
        ' cohesion. The type 1 branch below reads UndrainedShearStrength back after the
        ' adjustment, so any change the sounding makes to it reaches the spring.
        soildat.UndrainedShearStrength = SoilSpringProperites_i.Cohesion(cptprofile_top)

        ' The adjustment also receives the project info, KasFlag and the left pressure sample's
        ' active and cohesive flags, so the same depth can give different soil for different
        ' samples.
        cptprofile.AdjustSoilAtDepth(soildat, depth, parent_hp, KasFlag, LeftPressureData_LevelI.IsActive, LeftPressureData_LevelI.IsCohesive)

        ' The adjusted friction angle is stored back into the VoidRatio slot. Every later step in
        ' this method works on that stored value.
        SoilSpringProperites_i.VoidRatio(cptprofile_top) = soildat.FrictionAngle
        If Not KasFlag Then
            SoilSpringProperites_i.VoidRatio(cptprofile_top) *= BinaryResources.GetDouble(242)
        End If
        ' F_Fr is applied only when it is positive and not exactly 1. A zero or negative factor
        ' leaves the friction unchanged, which avoids the division. Math.Tan and Math.Atan work in
        ' radians: 0.6 rad with F_Fr = 1.25 gives tan 0.6841, divided gives 0.5473, and atan gives
        ' about 0.5006 rad.
        If (DesignCodes.Cases(0).F_Fr = 1) = False And DesignCodes.Cases(0).F_Fr > 0 Then
            SoilSpringProperites_i.VoidRatio(cptprofile_top) = Math.Atan(Math.Tan(SoilSpringProperites_i.VoidRatio(cptprofile_top)) / DesignCodes.Cases(0).F_Fr)
        End If

        ' Soil type 1 may be switched to zero friction with the sounding's undrained strength and
        ' then takes the F_Su factor. Every other type keeps its friction and has its cohesion
        ' reduced by F_C.
        If soildat.SoilType = 1 Then
            ' Any positive UndrainedAnalysis setting on the stage zeroes friction and replaces
            ' cohesion with the adjusted UndrainedShearStrength. This happens before the F_Su
            ' reduction, so that reduction applies to the sounding value.
            If BasePro.UndrainedAnalysis > 0 Then
                SoilSpringProperites_i.VoidRatio(cptprofile_top) = 0
                SoilSpringProperites_i.Cohesion(cptprofile_top) = soildat.UndrainedShearStrength
            End If
            If DesignCodes.Cases(0).F_Su <> 1 Then
                ' Dividing by the factor reduces strength: Su = 50 with F_Su = 1.25 becomes 40. A
                ' factor of exactly 1 skips the multiplication.
                SoilSpringProperites_i.Cohesion(cptprofile_top) *= 1 / DesignCodes.Cases(0).F_Su
            End If
        Else
            If DesignCodes.Cases(0).F_C <> 1 Then
                SoilSpringProperites_i.Cohesion(cptprofile_top) *= 1 / DesignCodes.Cases(0).F_C
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies each spring's SoilType from the layer its SoilIndex points at, for stage columns 0
    ''' through upperIndex inclusive, on all four spring arrays. SoilIndex must already be filled,
    ''' for example by SetUp_SoilSpringStandardProp_BASE; otherwise every spring reads whatever
    ''' layer its index currently holds.
    ''' </summary>
    Public Sub SetUp_SoilSpringSoilTypes(ByRef RES As WallSolver, _
                                         ByRef Soils_i As List(Of EarthPressure.SoilLayer2), _
                                         ByRef upperIndex As Integer)

        For Counter = 0 To upperIndex
            ' The node range comes from ActiveSpringsA alone. ActiveSpringsB, PassiveSpringsA and
            ' PassiveSpringsB must therefore be at least as long, or the indexing throws.
            For Incr = 0 To RES.ActiveSpringsA.GetUpperBound(0)

                'Left
                RES.ActiveSpringsA(Incr).SoilType(Counter) = Soils_i(RES.ActiveSpringsA(Incr).SoilIndex(Counter)).SoilType
                RES.ActiveSpringsB(Incr).SoilType(Counter) = Soils_i(RES.ActiveSpringsB(Incr).SoilIndex(Counter)).SoilType

                'Right
                RES.PassiveSpringsA(Incr).SoilType(Counter) = Soils_i(RES.PassiveSpringsA(Incr).SoilIndex(Counter)).SoilType
                RES.PassiveSpringsB(Incr).SoilType(Counter) = Soils_i(RES.PassiveSpringsB(Incr).SoilIndex(Counter)).SoilType


            Next
        Next
    End Sub

    ''' <summary>
    ''' Hands each stage to MseCalculator.RecheckSoilSpringAct together with its position in
    ''' BUILDINGS_i, which is used there as the stage index.
    ''' </summary>
    Public Sub RecheckSoilSpringAct(ByRef RES As WallSolver, ByRef BUILDINGS_i As List(Of StageSettings))

        For iii = 0 To BUILDINGS_i.Count - 1
            MseCalculator.RecheckSoilSpringAct(RES, BUILDINGS_i(iii), iii)
        Next

    End Sub

    ''' <summary>
    ''' Runs the undrained strength set-up for every stage. Without UseMaxStrength, every stage
    ''' reads its vertical stresses from column Stage_IndexLevelI. With UseMaxStrength, stage iii
    ''' reads from its own column iii. In both cases the spring cohesion is written into column iii.
    ''' </summary>
    Public Sub SetUp_SuSVE_ClayStrengthsAllStages(ByRef Stage_IndexLevelI As Integer _
                                           , ByRef RES As WallSolver, ByRef Soils_i As List(Of EarthPressure.SoilLayer2) _
                                           , ByRef BUILDINGS_i As List(Of StageSettings) _
                                           , ByRef DesignCodes As SoilCodeSet _
                                           , ByRef UseMaxStrength As Boolean _
                                           , ByRef K0Castings As ProjectInfoHelper.ProjectInfo2)

        If Not UseMaxStrength Then
            For iii = 0 To BUILDINGS_i.Count - 1
                ' Stages whose UndrainedAnalysis equals the value loaded from resource int 2 are
                ' skipped here. Stages set to 0 pass this test but exit at the start of the
                ' seven-argument overload.
                If BUILDINGS_i(iii).UndrainedAnalysis <> BinaryResources.GetInt(2) Then
                    SetUp_SuSVE_ClayStrengths(iii, Stage_IndexLevelI, RES, Soils_i, BUILDINGS_i(iii), DesignCodes, K0Castings)
                End If
            Next
        Else
            For iii = 0 To BUILDINGS_i.Count - 1
                If BUILDINGS_i(iii).UndrainedAnalysis <> BinaryResources.GetInt(2) Then
                    SetUp_SuSVE_ClayStrengths(iii, iii, RES, Soils_i, BUILDINGS_i(iii), DesignCodes, K0Castings)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Chooses the undrained strength factor for one stage and passes it to the Double overload of
    ''' the same name.
    ''' </summary>
    Public Sub SetUp_SuSVE_ClayStrengths(ByRef iii As Integer _
                                         , ByRef Stage_IndexLevelI As Integer _
                                         , ByRef RES As WallSolver _
                                         , ByRef Soils_i As List(Of EarthPressure.SoilLayer2) _
                                         , ByRef BUILDING_i As StageSettings _
                                         , ByRef DesignCodes As SoilCodeSet _
                                         , ByRef K0Castings As ProjectInfoHelper.ProjectInfo2)

        Dim FsuFactorPlaxis As Double

        ' A single selected code without multiple codes reads F_Su from SoilCodeDefaults at the
        ' stage's code index and case. Multiple codes use the first case of DesignCodes. Otherwise
        ' the factor is 1, which leaves strengths unfactored. VB's And evaluates both operands, so
        ' UseMultipleCodes is read even when SoilCode_Use is false.
        If BUILDING_i.SoilCode_Use And BUILDING_i.UseMultipleCodes = False Then
            FsuFactorPlaxis = SoilCodeDefaults.Columns(BUILDING_i.SoilCode_Index).Cases(BUILDING_i.SoilCode_Case).F_Su
        ElseIf BUILDING_i.UseMultipleCodes Then
            FsuFactorPlaxis = DesignCodes.Cases(0).F_Su
        Else
            FsuFactorPlaxis = 1
        End If

        SetUp_SuSVE_ClayStrengths(iii, Stage_IndexLevelI, RES, Soils_i, BUILDING_i, FsuFactorPlaxis, K0Castings)

    End Sub

    ''' <summary>
    ''' Sets cohesion on all four springs at every node for stage column iii. The active springs are
    ''' driven by AtRestV and the passive springs by ResultsRa, both taken from column
    ''' Stage_IndexLevelI. Nothing is done unless the stage uses an undrained analysis and at least
    ''' one type 1 layer has UseClaySVEslope set.
    ''' </summary>
    Public Sub SetUp_SuSVE_ClayStrengths(ByRef iii As Integer _
                                         , ByRef Stage_IndexLevelI As Integer _
                                         , ByRef RES As WallSolver _
                                         , ByRef Soils_i As List(Of EarthPressure.SoilLayer2) _
                                         , ByRef BUILDING_i As StageSettings _
                                         , ByRef FsuFactorPlaxis As Double _
                                         , ByRef K0Castings As ProjectInfoHelper.ProjectInfo2)

        Dim YZZ, NNN As Integer
        Dim ZDIFF() As Double
        Dim VERTDIFF() As Double
        Dim YS() As Double

        If BUILDING_i.UndrainedAnalysis = 0 Then Exit Sub
        ' The scan starts at layer index 1, so the entry at index 0 of Soils_i never enables the
        ' set-up on its own.
        For YZZ = 1 To Soils_i.Count - 1
            If Soils_i(YZZ).SoilType = 1 Then
                ' The first matching layer jumps to label 4 past the Exit Sub. Reaching the end of
                ' the scan without a match ends the method with all springs untouched.
                If Soils_i(YZZ).UseClaySVEslope Then GoTo 4
            End If
        Next
        '******SCAN Ends here
        Exit Sub
4:
        ' Node count comes from the elevation array RES.RES.EL. All four spring arrays, AtRestV
        ' and ResultsRa must cover the same index range.
        NNN = RES.RES.EL.GetUpperBound(0)
        ReDim ZDIFF(NNN)
        ReDim VERTDIFF(NNN)
        ReDim YS(NNN)
        '******MAIN LOOP
        For YZZ = 0 To RES.RES.EL.GetUpperBound(0)
            'Left side
            SetUpClaySoilSpringC_ForSuSVE(RES.ActiveSpringsA(YZZ) _
                                            , iii _
                                            , FsuFactorPlaxis _
                                            , RES.AtRestV(YZZ, Stage_IndexLevelI) _
                                            , Soils_i _
                                            , BUILDING_i _
                                            , K0Castings)
            ' Both active springs at a node receive the same vertical value, so they differ only
            ' if their soil index or active flag differs.
            SetUpClaySoilSpringC_ForSuSVE(RES.ActiveSpringsB(YZZ) _
                                            , iii _
                                            , FsuFactorPlaxis _
                                            , RES.AtRestV(YZZ, Stage_IndexLevelI) _
                                            , Soils_i _
                                            , BUILDING_i _
                                            , K0Castings)

            ' ZDIFF is filled after ActiveSpringsB has been updated, so it records the cohesion
            ' this pass produced, or the earlier value if that spring was skipped.
            ZDIFF(YZZ) = RES.ActiveSpringsB(YZZ).Cohesion(iii)
            VERTDIFF(YZZ) = RES.AtRestV(YZZ, Stage_IndexLevelI)
            YS(YZZ) = RES.RES.EL(YZZ)

            'Right Side
            SetUpClaySoilSpringC_ForSuSVE(RES.PassiveSpringsA(YZZ) _
                                            , iii _
                                            , FsuFactorPlaxis _
                                            , RES.ResultsRa(YZZ, Stage_IndexLevelI) _
                                            , Soils_i _
                                            , BUILDING_i _
                                            , K0Castings)
            ' The passive side is driven by ResultsRa rather than AtRestV, so the two sides of the
            ' wall at one node can end with different cohesion from the same layer.
            SetUpClaySoilSpringC_ForSuSVE(RES.PassiveSpringsB(YZZ) _
                                            , iii _
                                            , FsuFactorPlaxis _
                                            , RES.ResultsRa(YZZ, Stage_IndexLevelI) _
                                            , Soils_i _
                                            , BUILDING_i _
                                            , K0Castings)
        Next 'YZZ
        '*****END MAIN LOOP
    End Sub

    ''' <summary>
    ''' Sets one spring's cohesion in column kai from a linear strength profile: start strength
    ''' scaled by the project offset, plus slope times the supplied vertical value. The result is
    ''' divided by the strength factor only when the layer uses variation, then capped by the
    ''' factored maximum Su and floored at zero. Springs failing any guard keep their existing
    ''' cohesion.
    ''' </summary>
    Public Sub SetUpClaySoilSpringC_ForSuSVE(ByRef PresData As SoilData2 _
                                             , ByRef kai As Integer _
                                             , ByRef FsuFactorPlaxis_ As Double _
                                             , ByRef VerticalCoordinate As Double _
                                             , ByRef Soils_i As List(Of EarthPressure.SoilLayer2) _
                                             , ByRef BUILDING_i As StageSettings _
                                             , ByRef K0Castings As ProjectInfoHelper.ProjectInfo2)

        Dim VCoordMAX, SU_ini, SU_max As Double

        ' The spring must be active in column kai and point at a type 1 layer with UseClaySVEslope
        ' set.
        If PresData.IsActive(kai) = False Then Exit Sub
        If Not Soils_i(PresData.SoilIndex(kai)).SoilType = 1 Then Exit Sub
        If Not Soils_i(PresData.SoilIndex(kai)).UseClaySVEslope Then Exit Sub
        ' This nested single-line If exits only when both conditions hold: the stage's
        ' UndrainedAnalysis equals resource int 3 and the layer is marked drained.
        If BUILDING_i.UndrainedAnalysis = BinaryResources.GetInt(3) Then If Soils_i(PresData.SoilIndex(kai)).IsDrained Then Exit Sub

        ' Without UseInVariation the divisor becomes 1, so the linear value is unfactored. The cap
        ' below is still divided by FsuFactorPlaxis_ in that case.
        VCoordMAX = FsuFactorPlaxis_
        If Not Soils_i(PresData.SoilIndex(kai)).UseInVariation Then VCoordMAX = 1

        SU_ini = Soils_i(PresData.SoilIndex(kai)).SuStart / FsuFactorPlaxis_
        ' SU_max is the layer's UndrainedShearStrength divided by the factor, and it is multiplied
        ' by K0Castings.Offset in the cap.
        SU_max = Soils_i(PresData.SoilIndex(kai)).UndrainedShearStrength / FsuFactorPlaxis_
        ' With SuStart 20, Offset 1, slope 0.25, vertical value 100, factor 1.25 and
        ' UseInVariation on: (20 + 25) / 1.25 = 36.
        PresData.Cohesion(kai) = (Soils_i(PresData.SoilIndex(kai)).SuStart * K0Castings.Offset + Soils_i(PresData.SoilIndex(kai)).fClaySVEslope * VerticalCoordinate) / VCoordMAX
        ' Continuing that example with Su 50, the cap is 50 / 1.25 = 40, so 36 stands. A vertical
        ' value of 200 gives (20 + 50) / 1.25 = 56, which is cut to 40.
        PresData.Cohesion(kai) = Math.Min(PresData.Cohesion(kai), SU_max * K0Castings.Offset)
        ' A negative vertical value can push the linear term below zero. The floor keeps cohesion
        ' at zero instead.
        PresData.Cohesion(kai) = Math.Max(PresData.Cohesion(kai), 0)

    End Sub

    ''' <summary>
    ''' Selects which routine fills the springs' standard soil properties. Without CustomCastOnRES,
    ''' the base routines are used; with it, the custom layer-line routines receive the progress
    ''' object as well. Within each branch, the zoned variant is chosen whenever the section has any
    ''' soil zones. When Form1_i is set, a log line naming the level is written first.
    ''' </summary>
    Public Sub SetUp_SoilSpringStandardProperties(ByRef BasePro As BoringHelpers.Boring, _
                                                  ByRef RES As WallSolver, _
                                                  ByRef BUILDING_i As List(Of StageSettings), _
                                                  ByRef DesignCodeData_Kas_i As FlowSettings, _
                                                  ByRef Soils_i As List(Of EarthPressure.SoilLayer2), _
                                                  ByRef HPROFILE_i As SummaryTableBuilder.DesignSection, _
                                                  ByRef Z_1StIsActive As Boolean, _
                                                  ByRef StageCountLevelI As Integer, _
                                                  ByRef CustomCastOnRES As Boolean, _
                                                  ByRef K0Castings As RetainingWall, _
                                                  ByRef Form1_i As LogFile, _
                                                  ByRef CalculateProgressBar_i As ProjectModel)
        Dim txt As String

        If Not CustomCastOnRES Then
            If Form1_i IsNot Nothing Then
                txt = "Setting up Soil Springs for Custom Cast on RES of Level = " & StageCountLevelI & " for selected case study = " & BasePro.Name
                Form1_i.WriteMSG(txt)
            End If
            ' An empty SoilZones collection selects the plain routine. Any zone at all switches to
            ' the zoned variant.
            If HPROFILE_i.SoilZones.Count = 0 Then
                SetUp_SoilSpringStandardProp_BASE(BasePro _
                                                  , RES _
                                                  , BUILDING_i _
                                                  , DesignCodeData_Kas_i _
                                                  , Soils_i _
                                                  , HPROFILE_i _
                                                  , Z_1StIsActive _
                                                  , StageCountLevelI _
                                                  , K0Castings)
            Else
                SetUp_SoilSpringStandardProp_BASE_WithZones(BasePro _
                                                            , RES _
                                                            , BUILDING_i _
                                                            , DesignCodeData_Kas_i _
                                                            , Soils_i _
                                                            , HPROFILE_i _
                                                            , Z_1StIsActive _
                                                            , StageCountLevelI _
                                                            , K0Castings)
            End If
        Else
            If Form1_i IsNot Nothing Then
                txt = "Setting up Soil Springs for Casting of Level = " & StageCountLevelI & " on Custom Wall Location = " & RES.RES.x
                Form1_i.WriteMSG(txt)
            End If
            If HPROFILE_i.SoilZones.Count = 0 Then

                SetUp_SoilSpringStandardPropCustomLayerLines(BasePro _
                                                             , RES _
                                                             , BUILDING_i _
                                                             , DesignCodeData_Kas_i _
                                                             , Soils_i _
                                                             , HPROFILE_i _
                                                             , Z_1StIsActive _
                                                             , StageCountLevelI _
                                                             , K0Castings _
                                                             , CalculateProgressBar_i)
            Else
                SetUp_SoilSpringStandardPropCustomLayerLines_WitZones(BasePro _
                                                                      , RES _
                                                                      , BUILDING_i _
                                                                      , DesignCodeData_Kas_i _
                                                                      , Soils_i _
                                                                      , HPROFILE_i _
                                                                      , Z_1StIsActive _
                                                                      , StageCountLevelI _
                                                                      , K0Castings _
                                                                      , CalculateProgressBar_i)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fills soil index, layer id and scaled layer properties on all four spring arrays for every
    ''' stage, walking down the boring's layers by node elevation. It then sets each spring's active
    ''' and fixed flags per stage from that stage's surfaces and water levels. Finally it asks the
    ''' first anchor to deactivate wall springs above the current wall top.
    ''' </summary>
    Public Sub SetUp_SoilSpringStandardProp_BASE(ByRef BasePro As BoringHelpers.Boring, _
                                                  ByRef RES As WallSolver, _
                                                  ByRef BUILDING_i As List(Of StageSettings), _
                                                  ByRef DesignCodeData_Kas_i As FlowSettings, _
                                                  ByRef Soils_i As List(Of EarthPressure.SoilLayer2), _
                                                  ByRef HPROFILE_i As SummaryTableBuilder.DesignSection, _
                                                  ByRef Z_1StIsActive As Boolean, _
                                                  ByRef StageCountLevelI As Integer, _
                                                  ByRef K0Castings As RetainingWall)

        Dim DEPTHCOUNTER As Integer
        Dim PROFILEPOINTER_ini, PROFILEPOINTER, NLAYERS As Integer
        Dim SpringLat_i, SpringLatX_i As Double
        ' Boring layers are addressed from index 1, with layer 1 at the top of the profile.
        PROFILEPOINTER_ini = 1
        NLAYERS = BasePro.Nlayers()
        ' Both factors are first loaded from resources and then replaced below from the section's
        ' project info. Only the replaced values are used.
        Dim UnitFactor As Double = BinaryResources.GetDouble(86)
        Dim ReeseFactor As Double = BinaryResources.GetDouble(305)
        ' UnitFactor is the reciprocal of the offset, so dividing by it multiplies by the offset:
        ' Offset 1000 gives UnitFactor 0.001, and a unit weight of 18 is stored as 18000.
        UnitFactor = 1 / HPROFILE_i.ProjectInfo.Offset
        ' The Reese stiffness is scaled by the project Scale raised to a resource-loaded exponent,
        ' and it is also divided by UnitFactor.
        ReeseFactor = Math.Pow(HPROFILE_i.ProjectInfo.Scale, BinaryResources.GetDouble(11))
        ' Every stage column iii receives the same layer assignment, because the layer walk
        ' depends only on node elevations and the boring.
        For iii = 0 To BUILDING_i.Count - 1
            ' An NLAYERS of zero or less matches neither case, so no layer properties are written
            ' and only the flag phase below runs.
            Select Case NLAYERS
                Case 1
                    Try
                        ' The loop runs to NodeCount() inclusive, so every spring array needs
                        ' NodeCount() + 1 entries.
                        For DEPTHCOUNTER = 0 To RES.NodeCount()
                            RES.ActiveSpringsA(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex
                            RES.ActiveSpringsB(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex
                            RES.PassiveSpringsA(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex
                            RES.PassiveSpringsB(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex
                            RES.ActiveSpringsA(DEPTHCOUNTER).LayerIds(iii) = 1
                            RES.ActiveSpringsB(DEPTHCOUNTER).LayerIds(iii) = 1
                            RES.PassiveSpringsA(DEPTHCOUNTER).LayerIds(iii) = 1
                            RES.PassiveSpringsB(DEPTHCOUNTER).LayerIds(iii) = 1
                            ' The FrictionAngle slot receives the layer's total unit weight and
                            ' the UnitWeight slot the dry unit weight, both divided by UnitFactor.
                            RES.ActiveSpringsA(DEPTHCOUNTER).FrictionAngle(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).UnitWeightTotal / UnitFactor
                            RES.ActiveSpringsA(DEPTHCOUNTER).UnitWeight(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).UnitWeightDry / UnitFactor
                            RES.ActiveSpringsA(DEPTHCOUNTER).e50(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                            RES.ActiveSpringsA(DEPTHCOUNTER).Stiffness(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).kReese / UnitFactor * ReeseFactor
                            RES.ActiveSpringsA(DEPTHCOUNTER).OCR(0) = BasePro.Layers(PROFILEPOINTER_ini).OCR
                            RES.ActiveSpringsA(DEPTHCOUNTER).Ko(iii) = BasePro.Layers(PROFILEPOINTER_ini).Ko
                            ' The B, then passive, copies read from ActiveSpringsA at this node.
                            ' ActiveSpringsA must be filled first in this order.
                            RES.ActiveSpringsB(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex
                            RES.ActiveSpringsB(DEPTHCOUNTER).FrictionAngle(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).FrictionAngle(iii)
                            RES.ActiveSpringsB(DEPTHCOUNTER).UnitWeight(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).UnitWeight(iii)
                            RES.ActiveSpringsB(DEPTHCOUNTER).e50(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).e50(iii)
                            RES.ActiveSpringsB(DEPTHCOUNTER).Stiffness(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).Stiffness(iii)
                            RES.ActiveSpringsB(DEPTHCOUNTER).OCR(0) = BasePro.Layers(PROFILEPOINTER_ini).OCR
                            RES.ActiveSpringsB(DEPTHCOUNTER).Ko(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).Ko(iii)

                            RES.PassiveSpringsB(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex
                            ' These statements assign whole members of PassiveSpringsB from
                            ' ActiveSpringsA rather than element iii.
                            RES.PassiveSpringsB(DEPTHCOUNTER).FrictionAngle = RES.ActiveSpringsA(DEPTHCOUNTER).FrictionAngle
                            RES.PassiveSpringsB(DEPTHCOUNTER).UnitWeight = RES.ActiveSpringsA(DEPTHCOUNTER).UnitWeight
                            RES.PassiveSpringsB(DEPTHCOUNTER).e50 = RES.ActiveSpringsA(DEPTHCOUNTER).e50
                            RES.PassiveSpringsB(DEPTHCOUNTER).Stiffness = RES.ActiveSpringsA(DEPTHCOUNTER).Stiffness
                            RES.PassiveSpringsB(DEPTHCOUNTER).OCR(0) = BasePro.Layers(PROFILEPOINTER_ini).OCR
                            RES.PassiveSpringsB(DEPTHCOUNTER).Ko = RES.ActiveSpringsA(DEPTHCOUNTER).Ko

                            ' Kx on every side is the layer's ShearStiffnessZ, taken unscaled.
                            RES.PassiveSpringsA(DEPTHCOUNTER).Kx(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).ShearStiffnessZ
                            RES.PassiveSpringsB(DEPTHCOUNTER).Kx(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).ShearStiffnessZ

                            RES.PassiveSpringsA(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex
                            RES.PassiveSpringsA(DEPTHCOUNTER).FrictionAngle(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).FrictionAngle(iii)
                            RES.PassiveSpringsA(DEPTHCOUNTER).UnitWeight(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).UnitWeight(iii)
                            RES.PassiveSpringsA(DEPTHCOUNTER).e50(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).e50(iii)
                            RES.PassiveSpringsA(DEPTHCOUNTER).Stiffness(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).Stiffness(iii)
                            RES.PassiveSpringsA(DEPTHCOUNTER).OCR(0) = BasePro.Layers(PROFILEPOINTER_ini).OCR
                            RES.PassiveSpringsA(DEPTHCOUNTER).Ko = RES.ActiveSpringsA(DEPTHCOUNTER).Ko
                            ' PressureAu and PressureAv are per-node arrays, not per-stage arrays,
                            ' and both receive the layer's Poisson ratio.
                            RES.PressureAu(DEPTHCOUNTER) = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).PoissonRatio
                            RES.PressureAv(DEPTHCOUNTER) = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).PoissonRatio
                            ' The spring's Depth member receives the layer's InterfaceFriction.
                            RES.PassiveSpringsA(DEPTHCOUNTER).Depth = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).InterfaceFriction
                            RES.PassiveSpringsB(DEPTHCOUNTER).Depth = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).InterfaceFriction
                            RES.ActiveSpringsA(DEPTHCOUNTER).Depth = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).InterfaceFriction
                            RES.ActiveSpringsB(DEPTHCOUNTER).Depth = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).InterfaceFriction
                            RES.ActiveSpringsA(DEPTHCOUNTER).Kx(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).ShearStiffnessZ
                            RES.ActiveSpringsB(DEPTHCOUNTER).Kx(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER_ini).SoilTypeIndex).ShearStiffnessZ

                        Next
                    Catch ex As Exception
                        ' Any exception is shown in a message box and the rest of this stage's
                        ' nodes keep their previous values. The outer loop then goes on to the
                        ' next stage.
                        MsgBox(ex.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(904)))  ''''CUSTOM CAST NOT WRITING doesn't WORK for extended lines after endof profile layers
                    End Try
                Case Is > 1
                    ' First pass for the B springs. The pointer restarts at the top layer and
                    ' moves down at most one layer per node. It therefore relies on nodes running
                    ' from top to bottom with no more than one layer top crossed between
                    ' consecutive nodes.
                    PROFILEPOINTER = 1
                    For DEPTHCOUNTER = 0 To RES.NodeCount()
                        'Custom cast on RES account
                        If PROFILEPOINTER + 1 <= NLAYERS Then
                            If (RES.RES.EL(DEPTHCOUNTER) < BasePro.Layers(PROFILEPOINTER).EL And RES.RES.EL(DEPTHCOUNTER) > BasePro.Layers(PROFILEPOINTER + 1).EL) Then
                                PROFILEPOINTER = PROFILEPOINTER
                            End If
                            ' The B pass advances on less-or-equal. With layer 2's top at EL 5, a
                            ' node at exactly 5 is given layer 2 here.
                            If RES.RES.EL(DEPTHCOUNTER) <= BasePro.Layers(PROFILEPOINTER + 1).EL Then
                                PROFILEPOINTER = PROFILEPOINTER + 1
                            End If
                        End If
                        'end of ZONE ACCOUNT

                        'ZZZ that is for above last level of profile used to render level of wall and nll
                        PROFILEPOINTER = Math.Min(PROFILEPOINTER, NLAYERS)
                        ' Only type 1 layers set IsDrained in the B pass, from the layer's
                        ' IsUndrained. Other types leave the B springs' IsDrained as it was.
                        If Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).SoilType = 1 Then
                            RES.ActiveSpringsB(DEPTHCOUNTER).IsDrained(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).IsUndrained
                            RES.PassiveSpringsB(DEPTHCOUNTER).IsDrained(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).IsUndrained
                        End If
                        RES.ActiveSpringsB(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER).SoilTypeIndex
                        RES.PassiveSpringsB(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER).SoilTypeIndex
                        RES.ActiveSpringsB(DEPTHCOUNTER).LayerIds(iii) = PROFILEPOINTER
                        RES.PassiveSpringsB(DEPTHCOUNTER).LayerIds(iii) = PROFILEPOINTER
                        RES.ActiveSpringsB(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER).SoilTypeIndex
                        RES.ActiveSpringsB(DEPTHCOUNTER).FrictionAngle(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).UnitWeightTotal / UnitFactor
                        RES.ActiveSpringsB(DEPTHCOUNTER).UnitWeight(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).UnitWeightDry / UnitFactor
                        RES.ActiveSpringsB(DEPTHCOUNTER).e50(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                        RES.ActiveSpringsB(DEPTHCOUNTER).Stiffness(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).kReese / UnitFactor * ReeseFactor
                        RES.ActiveSpringsB(DEPTHCOUNTER).OCR(0) = BasePro.Layers(PROFILEPOINTER).OCR
                        RES.ActiveSpringsB(DEPTHCOUNTER).Ko(iii) = (BasePro.Layers(PROFILEPOINTER).Ko)
                        RES.ActiveSpringsB(DEPTHCOUNTER).Depth = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).InterfaceFriction
                        RES.ActiveSpringsB(DEPTHCOUNTER).Kx(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).ShearStiffnessZ

                        RES.PassiveSpringsB(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER).SoilTypeIndex
                        RES.PassiveSpringsB(DEPTHCOUNTER).FrictionAngle(iii) = RES.ActiveSpringsB(DEPTHCOUNTER).FrictionAngle(iii)
                        RES.PassiveSpringsB(DEPTHCOUNTER).UnitWeight(iii) = RES.ActiveSpringsB(DEPTHCOUNTER).UnitWeight(iii)
                        RES.PassiveSpringsB(DEPTHCOUNTER).e50(iii) = RES.ActiveSpringsB(DEPTHCOUNTER).e50(iii)
                        RES.PassiveSpringsB(DEPTHCOUNTER).Stiffness(iii) = RES.ActiveSpringsB(DEPTHCOUNTER).Stiffness(iii)
                        RES.PassiveSpringsB(DEPTHCOUNTER).OCR(0) = BasePro.Layers(PROFILEPOINTER).OCR
                        RES.PassiveSpringsB(DEPTHCOUNTER).Ko(iii) = BasePro.Layers(PROFILEPOINTER).Ko
                        ' PressureAv comes from the B pass's layer, so at a layer boundary it
                        ' takes the lower layer's Poisson ratio.
                        RES.PressureAv(DEPTHCOUNTER) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).PoissonRatio
                        RES.PassiveSpringsB(DEPTHCOUNTER).Depth = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).InterfaceFriction

                        RES.PassiveSpringsB(DEPTHCOUNTER).Kx(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).ShearStiffnessZ

                    Next 'DEPTHCOUNTER
                    ' Second pass for the A springs, walking the layers again from the top.
                    PROFILEPOINTER = 1
                    For DEPTHCOUNTER = 0 To RES.NodeCount()
                        'Custom cast on RES account
                        If PROFILEPOINTER + 1 <= NLAYERS Then
                            If (RES.RES.EL(DEPTHCOUNTER) < BasePro.Layers(PROFILEPOINTER).EL And RES.RES.EL(DEPTHCOUNTER) >= BasePro.Layers(PROFILEPOINTER + 1).EL) Then
                                PROFILEPOINTER = PROFILEPOINTER
                            End If
                            ' The A pass advances only on strictly less. The node at EL 5 from the
                            ' earlier example stays in layer 1 for the A springs, so the two
                            ' spring sets straddle the boundary.
                            If RES.RES.EL(DEPTHCOUNTER) < BasePro.Layers(PROFILEPOINTER + 1).EL Then
                                PROFILEPOINTER = PROFILEPOINTER + 1
                            End If
                        End If
                        'end of ZONE ACCOUNT

                        'ZZZ that is for above last level of profile used to render level of wall and nll
                        PROFILEPOINTER = Math.Min(PROFILEPOINTER, NLAYERS)
                        RES.ActiveSpringsA(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER).SoilTypeIndex
                        RES.PassiveSpringsA(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER).SoilTypeIndex
                        RES.ActiveSpringsA(DEPTHCOUNTER).LayerIds(iii) = PROFILEPOINTER
                        RES.PassiveSpringsA(DEPTHCOUNTER).LayerIds(iii) = PROFILEPOINTER
                        ' Unlike the B pass, the A pass sets IsDrained to False for every other
                        ' soil type.
                        If Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).SoilType <> 1 Then
                            RES.ActiveSpringsA(DEPTHCOUNTER).IsDrained(iii) = False
                            RES.PassiveSpringsA(DEPTHCOUNTER).IsDrained(iii) = False
                        Else
                            RES.ActiveSpringsA(DEPTHCOUNTER).IsDrained(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).IsUndrained
                            RES.PassiveSpringsA(DEPTHCOUNTER).IsDrained(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).IsUndrained
                        End If
                        RES.ActiveSpringsA(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER).SoilTypeIndex
                        RES.ActiveSpringsA(DEPTHCOUNTER).FrictionAngle(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).UnitWeightTotal / UnitFactor
                        RES.ActiveSpringsA(DEPTHCOUNTER).UnitWeight(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).UnitWeightDry / UnitFactor
                        RES.ActiveSpringsA(DEPTHCOUNTER).e50(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).e50 / BinaryResources.GetDouble(88)
                        RES.ActiveSpringsA(DEPTHCOUNTER).Stiffness(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).kReese / UnitFactor * ReeseFactor
                        RES.ActiveSpringsA(DEPTHCOUNTER).OCR(0) = BasePro.Layers(PROFILEPOINTER).OCR
                        RES.ActiveSpringsA(DEPTHCOUNTER).Ko(iii) = (BasePro.Layers(PROFILEPOINTER).Ko)
                        RES.ActiveSpringsA(DEPTHCOUNTER).Depth = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).InterfaceFriction
                        RES.ActiveSpringsA(DEPTHCOUNTER).Kx(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).ShearStiffnessZ

                        RES.PassiveSpringsA(DEPTHCOUNTER).SoilIndex(iii) = BasePro.Layers(PROFILEPOINTER).SoilTypeIndex
                        RES.PassiveSpringsA(DEPTHCOUNTER).FrictionAngle(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).FrictionAngle(iii)
                        RES.PassiveSpringsA(DEPTHCOUNTER).UnitWeight(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).UnitWeight(iii)
                        RES.PassiveSpringsA(DEPTHCOUNTER).e50(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).e50(iii)
                        RES.PassiveSpringsA(DEPTHCOUNTER).Stiffness(iii) = RES.ActiveSpringsA(DEPTHCOUNTER).Stiffness(iii)
                        RES.PassiveSpringsA(DEPTHCOUNTER).OCR(0) = BasePro.Layers(PROFILEPOINTER).OCR
                        RES.PassiveSpringsA(DEPTHCOUNTER).Ko(iii) = BasePro.Layers(PROFILEPOINTER).Ko
                        ' PressureAu comes from the A pass, so at a boundary node it takes the
                        ' upper layer's Poisson ratio.
                        RES.PressureAu(DEPTHCOUNTER) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).PoissonRatio

                        RES.PassiveSpringsA(DEPTHCOUNTER).Depth = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).InterfaceFriction

                        RES.PassiveSpringsA(DEPTHCOUNTER).Kx(iii) = Soils_i(BasePro.Layers(PROFILEPOINTER).SoilTypeIndex).ShearStiffnessZ
                    Next
            End Select
        Next

        ' Second phase: per stage, sets active and fixed flags on all four spring arrays from
        ' surface and water levels.
        Dim ZZZ, Ndepths, KKK As Integer
        For ZZZ = 0 To BUILDING_i.Count - 1
            ' The left ground level is the Y of the last point in the stage's LeftSurface.
            Ndepths = BUILDING_i(ZZZ).LeftSurface.GetUpperBound(0)
            KKK = 0
            ' Water levels default to WaterData.Z for the active side and WaterData.PrimaryValue
            ' for the passive side.
            SpringLat_i = BUILDING_i(ZZZ).WaterData.Z
            SpringLatX_i = BUILDING_i(ZZZ).WaterData.PrimaryValue
            If BUILDING_i(ZZZ).WaterData.UseWaterLine = True Then
                ' With a water line, the active-side level is read at the wall's x and the
                ' passive-side level at the X of the first right surface point.
                SpringLat_i = BUILDING_i(ZZZ).WaterData.CustomSurface.Y_Surface(RES.RES.x)
                SpringLatX_i = BUILDING_i(ZZZ).WaterData.CustomSurface.Y_Surface(BUILDING_i(ZZZ).RightSurface(0).X)
            End If

            For DEPTHCOUNTER = 0 To RES.NodeCount()
                ' Active flags are changed only when Z_1StIsActive is set. Otherwise the springs
                ' keep the IsActive values they already had.
                If Z_1StIsActive Then
                    If RES.RES.EL(DEPTHCOUNTER) < BUILDING_i(ZZZ).LeftSurface(Ndepths).Y Then
                        RES.ActiveSpringsA(DEPTHCOUNTER).IsActive(ZZZ) = True
                        RES.ActiveSpringsB(DEPTHCOUNTER).IsActive(ZZZ) = True
                    End If
                    If RES.RES.EL(DEPTHCOUNTER) > BUILDING_i(ZZZ).LeftSurface(Ndepths).Y Then
                        RES.ActiveSpringsA(DEPTHCOUNTER).IsActive(ZZZ) = False
                        RES.ActiveSpringsB(DEPTHCOUNTER).IsActive(ZZZ) = False
                    End If
                    ' A node exactly at the left surface has A inactive and B active. With the
                    ' surface at 10, a node at 10 gets A False and B True, and a node at 9.5 gets
                    ' both True. The test is exact Double equality.
                    If RES.RES.EL(DEPTHCOUNTER) = BUILDING_i(ZZZ).LeftSurface(Ndepths).Y Then
                        RES.ActiveSpringsA(DEPTHCOUNTER).IsActive(ZZZ) = False
                        RES.ActiveSpringsB(DEPTHCOUNTER).IsActive(ZZZ) = True
                    End If
                    ' KKK stays 0, so the passive side always uses the first RightSurface point.
                    If RES.RES.EL(DEPTHCOUNTER) < BUILDING_i(ZZZ).RightSurface(KKK).Y Then
                        RES.PassiveSpringsA(DEPTHCOUNTER).IsActive(ZZZ) = True
                        RES.PassiveSpringsB(DEPTHCOUNTER).IsActive(ZZZ) = True
                    End If
                    If RES.RES.EL(DEPTHCOUNTER) > BUILDING_i(ZZZ).RightSurface(KKK).Y Then
                        RES.PassiveSpringsA(DEPTHCOUNTER).IsActive(ZZZ) = False
                        RES.PassiveSpringsB(DEPTHCOUNTER).IsActive(ZZZ) = False
                    End If
                    If RES.RES.EL(DEPTHCOUNTER) = BUILDING_i(ZZZ).RightSurface(KKK).Y Then
                        RES.PassiveSpringsA(DEPTHCOUNTER).IsActive(ZZZ) = False
                        RES.PassiveSpringsB(DEPTHCOUNTER).IsActive(ZZZ) = True
                    End If
                End If

                ' IsFixed is cleared first and set again only for nodes strictly below the water
                ' level. A node exactly at the level ends up not fixed.
                RES.ActiveSpringsA(DEPTHCOUNTER).IsFixed(ZZZ) = False
                RES.ActiveSpringsB(DEPTHCOUNTER).IsFixed(ZZZ) = False
                If RES.RES.EL(DEPTHCOUNTER) < SpringLat_i Then
                    RES.ActiveSpringsA(DEPTHCOUNTER).IsFixed(ZZZ) = True
                    RES.ActiveSpringsB(DEPTHCOUNTER).IsFixed(ZZZ) = True
                End If
                RES.PassiveSpringsA(DEPTHCOUNTER).IsFixed(ZZZ) = False
                RES.PassiveSpringsB(DEPTHCOUNTER).IsFixed(ZZZ) = False
                ' The passive side compares against its own water level, so the two sides can
                ' differ at one node.
                If RES.RES.EL(DEPTHCOUNTER) < SpringLatX_i Then
                    RES.PassiveSpringsA(DEPTHCOUNTER).IsFixed(ZZZ) = True
                    RES.PassiveSpringsB(DEPTHCOUNTER).IsFixed(ZZZ) = True
                End If
            Next
            ' The anchor call runs only when Anchors is not Nothing. It passes the wall for
            ' StageCountLevelI, and any exception it throws is discarded, so the stage keeps the
            ' flags set above.
            Try
                'Custom Cast on RES Option
                If Not HPROFILE_i.Anchors Is Nothing Then Call HPROFILE_i.Anchors(0).DeactivateWallSpringsAboveCurrentWallTop(ZZZ, RES, HPROFILE_i.Anchors, StageCountLevelI, K0Castings, HPROFILE_i.Walls(StageCountLevelI))
                'END OF Custom Cast on RES Option
            Catch ex As Exception

            End Try

        Next

    End Sub


End Module
