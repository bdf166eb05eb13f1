Partial Module SoilSpringSetup
    ' SoilLayer2.AnisotropyMode of strength given by angle bands (SoilSublayers), as
    ' SetAdjustedStrength reads it (1 is the ellipse).
    Private Enum AnisotropyTypes
        ''' <summary>
        ''' Only layers with this mode are added to the index lists built by the two
        ''' discrete-anisotropy passes.
        ''' </summary>
        circular_segments = 2
    End Enum
    ' A ratio with no finite value.
    Private Const FplusINF As Double = Double.PositiveInfinity

#Region "Friction_Earth_Pressure_Subs"

    ''' <summary>
    ''' Set_initial_condition for earth pressures
    ''' </summary>
    ''' <param name="i_stage_int">The construction stage index </param>
    ''' <param name="Design">The design section data</param>
    ''' <param name="i_Wij">The wall side index</param>
    ''' <param name="uSAP">The wall solver instance</param>
    ''' <param name="IniStage">The settings of the initial construction stage </param>
    ''' <param name="WallFriction">The wall friction report text</param>
    ''' <param name="i_tn">The name of the construction stage</param>
    ''' <param name="SimpleText">The text collector of the calculation steps</param>
    ''' <param name="Walls">The retaining wall instance</param>
    ''' <param name="i_iCalc">Index flag for the current calculation</param>
    ''' <remarks></remarks>
    Public Sub SetupActiveEarthPressuresInitial(ByRef i_stage_int As Integer,
                                       ByRef Design As SummaryTableBuilder.DesignSection,
                                       ByRef i_Wij As Integer,
                                        ByRef uSAP As WallAnalysis.WallSolver,
                                        ByRef IniStage As StageListHelpers.StageSettings,
                                        ByRef WallFriction As String,
                                        ByRef i_tn As String,
                                        ByRef SimpleText As FormulaFormatting.FractionBuilder,
                                        ByRef Walls As WallAnalysis.RetainingWall,
                                        ByRef i_iCalc As Integer,
                                        ByRef TB_1 As TextBox,
                                        ByRef SoilColl As List(Of EarthPressure.SoilLayer2),
                                        ByRef log As FileUtilities.LogFile,
                                        ByRef ActiveAllWaterLevels As List(Of EarthPressure.SoilLayer2))

        ' UnitConversions.ProjectName is used here as the progress message for stage i_stage_int,
        ' and a newline is added before it goes to the text box.
        UnitConversions.ProjectName = "Step 12.1: Setting up active earth pressure initial conditions phase=" & i_stage_int
        UnitConversions.ProjectName = UnitConversions.ProjectName & vbNewLine
        ' Errors from the text box update or the log write are caught and dropped, so a display
        ' failure never stops the earth pressure setup that follows.
        Try
            UnitConversions.Update_TXTbox(TB_1, UnitConversions.ProjectName)

            If log IsNot Nothing Then
                log.WriteMSG(i_tn & " Calculating active earth pressure coefficients")
            End If


        Catch ex As Exception

        End Try
        ' The order of the steps matters. Drive_Ka runs first. Then Porosity is copied into
        ' Overburden. Then the friction and Ka changes run. Last, R is copied into Porosity. So
        ' Overburden keeps Porosity as it stood after Drive_Ka.
        Drive_Ka(i_stage_int, uSAP, i_Wij)

        ' Runs before any friction recalculation or MODIFY_WALLsprings_ChangeKa. That way
        ' Overburden keeps a copy taken before those later steps, on the side picked by i_Wij.
        PassSpringSaToSaInitial(i_stage_int, uSAP, i_Wij)

        ' When the wall is not an RT wall, wall friction is worked out again only if the stage
        ' asks for it (UseWallFRA) or the wall is inclined. Otherwise WallFriction comes back
        ' unchanged.
        If Not Walls.UseRT_Wall Then

            If IniStage.UseWallFRA Or Walls.WallIsInclined Then

                ' An inclined wall always takes the Bwall variant, even when UseWallFRA is also
                ' set.
                If Walls.WallIsInclined Then
                    SimpleText.Add_SimpleText("At active wall friction angle calculation for the inclined wall mode")

                    ' The two flags are passed as True, False here and in the RT-wall branch, so
                    ' both paths ask the Bwall routine for the same mode.
                    Drive_ReCALC_WallFriction_With_Bwall(i_stage_int, i_Wij, uSAP, IniStage, True, False,
                                                         WallFriction, i_tn & " ", Walls, ActiveAllWaterLevels)

                    If log IsNot Nothing Then
                        log.WriteMSG(WallFriction)
                    End If
                Else
                    SimpleText.Add_SimpleText("At active wall friction angle calculation for the inclined wall mode")

                    ' WallFriction is cleared before the call, so the text logged next starts from
                    ' an empty string.
                    WallFriction = ""
                    ' Unlike the Bwall variant, this call also gets SimpleText and
                    ' Design.ProjectInfo. The report text comes back through the ByRef
                    ' WallFriction.
                    Drive_ReCALC_WallFriction(i_stage_int, i_Wij, uSAP, IniStage, WallFriction, i_tn & " ", False, SimpleText, Walls, ActiveAllWaterLevels, Design.ProjectInfo)
                    If log IsNot Nothing Then
                        log.WriteMSG(WallFriction)
                    End If

                End If

            End If

        Else
            ' RT-wall path: the tie rod angles are set on the solver first. Then the friction is
            ' worked out again with the Bwall variant.
            If Walls.UseRT_Wall Then

                WallFriction = ""

                ' Takes the tie rods from Design.Walls(i_iCalc). So i_iCalc must be a valid index
                ' into Design.Walls on this path.
                WallStressCalculator.Set_RT_Wall_Angles(Design.Walls(i_iCalc).TieRods, uSAP, Walls)

                Drive_ReCALC_WallFriction_With_Bwall(i_stage_int, i_Wij, uSAP, IniStage, True, False, WallFriction,
                                                     i_tn & " ", Walls, ActiveAllWaterLevels)
                If log IsNot Nothing Then
                    log.WriteMSG(WallFriction)
                End If

                ' Cleared after logging, so on the RT-wall path the caller gets an empty
                ' WallFriction back. On the other paths it gets the report text.
                WallFriction = ""

            End If
        End If

        ' Runs after the friction step, so any changes it makes to Ka are applied to springs whose
        ' friction has already been updated. Both trailing flags are False.
        MODIFY_WALLsprings_ChangeKa(i_iCalc, uSAP, i_stage_int, Design.SoilChanges, IniStage, Design.ProjectInfo.UnitSystem, SoilColl, Design.ProjectInfo, False, Walls, False)

        ' Last step: each spring's final R is copied into Porosity on the side chosen by i_Wij.
        PassSpringReactionsToSa(i_stage_int, uSAP, i_Wij)

    End Sub
    ''' <summary>
    ''' Active-side pass for soils with discrete angle-band anisotropy. If no layer has that mode,
    ''' the springs are left exactly as they are. Otherwise each active spring node on the side
    ''' chosen by i_iCalc is sent to the per-spring routine.
    ''' </summary>
    Public Sub SetupActiveEarthPressuresAnisotropicDiscrete(ByRef i_stage_int As Integer,
                                                   ByRef SoilLayers As List(Of EarthPressure.SoilLayer2),
                                                   ByRef IniStage As StageListHelpers.StageSettings,
                                                   ByRef Walls As WallAnalysis.RetainingWall,
                                                   ByRef USAP As WallAnalysis.WallSolver,
                                                   ByRef MaxWaterVertStress As Double,
                                                   ByRef i_iCalc As Integer,
                                                   ByRef SoilPressureCoeffs As SoilCodeDefaults.SoilCodeSet,
                                                   ByRef SoilCombosData As ProjectInfoHelper.ProjectInfo2)

        ' This gate stops the list building and the spring loops when no layer uses discrete
        ' anisotropy.
        If EarthPressure.SoilLayer2.SoilsHaveDiscreteAnisotropy(SoilLayers) Then
            'Update Apr 29 2016
            'List containing the indexes of the soils with ANISOTROPY
            Dim ListSoilsWithAnisotropy As New List(Of Integer)
            'populate it
            For SoilCounter As Integer = 0 To SoilLayers.Count - 1
                ' Holds positions in SoilLayers, and these are compared with each spring's
                ' SoilIndex. Example: if layers 0 and 2 use circular_segments, the list is {0, 2},
                ' and springs in layer 1 are skipped.
                If SoilLayers(SoilCounter).AnisotropyMode = AnisotropyTypes.circular_segments Then
                    ListSoilsWithAnisotropy.Add(SoilCounter)
                End If
            Next
            'End update

            Dim SpringsDistal As Double
            ' Nodes are numbered from 1 to GetNd, so index 0 of the spring arrays is never visited
            ' here.
            SpringsDistal = USAP.GetNd

            ' i_iCalc picks the spring set. A value of 1 or less uses ActiveSpringsA/B with
            ' AtRestT and WaterPressureO. Any larger value uses PassiveSpringsA/B with AtRestU and
            ' WaterPressureP.
            If i_iCalc <= 1 Then


                ' Both springs at a node use the same AtRestT and WaterPressureO entries for that
                ' node and stage.
                For SpringsCounter As Integer = 1 To SpringsDistal
                    'SupportBase
                    SetupActiveEarthPressuresAnisotropicDiscreteSoilSpring(i_stage_int, USAP.ActiveSpringsA(SpringsCounter), IniStage,
                                                          USAP.AtRestT(SpringsCounter, i_stage_int),
                                                          USAP.WaterPressureO(SpringsCounter, i_stage_int),
                                                          Walls, USAP, MaxWaterVertStress, i_iCalc,
                                                          SoilPressureCoeffs, SoilLayers, ListSoilsWithAnisotropy, SoilCombosData)

                    'TOE
                    SetupActiveEarthPressuresAnisotropicDiscreteSoilSpring(i_stage_int, USAP.ActiveSpringsB(SpringsCounter), IniStage,
                                                          USAP.AtRestT(SpringsCounter, i_stage_int),
                                                          USAP.WaterPressureO(SpringsCounter, i_stage_int),
                                                          Walls, USAP, MaxWaterVertStress, i_iCalc,
                                                          SoilPressureCoeffs, SoilLayers, ListSoilsWithAnisotropy, SoilCombosData)
                Next

                'array size expands (one more element) due to additional input of distal k
                USAP.ActiveSpringsB(SpringsDistal).R(i_stage_int) = 0.0
            Else


                ' Same per-spring routine as above, fed the PassiveSprings set and the U/P arrays.
                For SpringsCounter As Integer = 1 To SpringsDistal
                    SetupActiveEarthPressuresAnisotropicDiscreteSoilSpring(i_stage_int, USAP.PassiveSpringsA(SpringsCounter), IniStage,
                                                          USAP.AtRestU(SpringsCounter, i_stage_int),
                                                          USAP.WaterPressureP(SpringsCounter, i_stage_int),
                                                          Walls, USAP, MaxWaterVertStress, i_iCalc,
                                                          SoilPressureCoeffs, SoilLayers, ListSoilsWithAnisotropy, SoilCombosData)


                    SetupActiveEarthPressuresAnisotropicDiscreteSoilSpring(i_stage_int, USAP.PassiveSpringsB(SpringsCounter), IniStage,
                                                          USAP.AtRestU(SpringsCounter, i_stage_int),
                                                          USAP.WaterPressureP(SpringsCounter, i_stage_int),
                                                          Walls, USAP, MaxWaterVertStress, i_iCalc,
                                                          SoilPressureCoeffs, SoilLayers, ListSoilsWithAnisotropy, SoilCombosData)
                Next

                'array size expands (one more element) due to additional input of distal k
                USAP.PassiveSpringsB(SpringsDistal).R(i_stage_int) = 0.0


            End If
        End If

    End Sub


    ''' <summary>
    ''' Handles one spring. Only a spring that is active at the stage and whose soil is in the
    ''' anisotropy list is changed. It works out a wedge coefficient from that soil's sublayers and
    ''' then raises the spring's Porosity and R to at least that coefficient.
    ''' </summary>
    Public Sub SetupActiveEarthPressuresAnisotropicDiscreteSoilSpring(ByRef i_stage_int As Integer, ByRef USAPSpring As SoilMath.SoilData2,
                                                             ByRef IniStage As StageListHelpers.StageSettings,
                                                             ByRef SoilKactive As Double,
                                                             ByRef SoilKpassive As Double,
                                                             ByRef Walls As WallAnalysis.RetainingWall,
                                                             ByRef USAP As WallAnalysis.WallSolver,
                                                             ByRef MaxWaterVertStress As Double, ByRef i_iCalc As Integer,
                                                             ByRef SoilPressureCoeffs As SoilCodeDefaults.SoilCodeSet,
                                                             ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef ListSoilsWithAnisotropy As List(Of Integer),
                                                             ByRef SoilCombosData As ProjectInfoHelper.ProjectInfo2)

        ' An inactive spring keeps all its values, so springs that are off at this stage are never
        ' raised.
        If Not USAPSpring.IsActive(i_stage_int) Then Exit Sub
        'Update Apr 29 2016
        If ListSoilsWithAnisotropy.Contains(USAPSpring.SoilIndex(i_stage_int)) Then
            'end Update
            Dim UseArching As Boolean = True

            ' Arching stays on unless the spring's soil type is 1 and the stage runs an undrained
            ' analysis that turns it off.
            If USAPSpring.SoilType(i_stage_int) = SoilTypes.Soil_Spring Then
                ' Methods 1 and 2 always turn arching off for such a spring. Method 3 turns it off
                ' only when the layer itself is marked undrained. Any other value, such as 0,
                ' leaves arching on.
                Select Case IniStage.UndrainedAnalysis
                    Case UndrainedMethod.UndrainedEffectiveStress,
                         UndrainedMethod.UndrainedEffectiveStress_UseCorrection
                        UseArching = False
                    Case UndrainedMethod.UndrainedTotalStress
                        'first check in the case that the layer is anisotropy with discrete circular segments ONLY
                        'and the undrained analysis is enabled
                        If SoilLayers(USAPSpring.SoilIndex(i_stage_int)).IsUndrained Then
                            UseArching = False
                        Else
                            'KEEP UNCHANGED
                        End If
                End Select


            End If

            ' Zero is passed as the Wamp input to the wedge routine.
            Dim temp_Wamp As Double = 0.0

            Dim temp_coef_ah As Double = 0.0

            ' The stage flag UseWallKaC decides whether the adhesion term is built from
            ' Walls.adhesionPerSu or set straight to 0.0.
            If IniStage.UseWallKaC Then
                temp_coef_ah = Walls.adhesionPerSu / FplusINF
            Else
                temp_coef_ah = 0.0
            End If

            ' The wedge routine receives the sublayers of this new SoilLayer2, filled by CopyTo,
            ' and not those of the SoilLayers entry itself.
            Dim tempSoilProfiles As New EarthPressure.SoilLayer2(True)
            SoilLayers(USAPSpring.SoilIndex(i_stage_int)).CopyTo(tempSoilProfiles, True, True)
            Dim temp_FRcoeff As Double = 0.0
            ' The active wall friction comes from the wall and this spring's VoidRatio at the
            ' stage, so it can differ from one spring to another.
            temp_FRcoeff = Return_ActiveWallFrictionDeltaRAD(Walls, USAPSpring.VoidRatio(i_stage_int))
            Dim temp_ForceMethod As Integer = 3
            ' Only Cases(1) of the code set supplies the factors on cohesion, undrained strength
            ' and friction, so Cases must have at least two entries.
            Dim CoreK_coef As Double = WallAnalysis2.AnalysisSettings.ActiveSoilPressureWedgeDiscreteStrengthProfs(tempSoilProfiles.SoilSublayers,
                                                                                i_iCalc, temp_FRcoeff, temp_Wamp,
                                                                                temp_ForceMethod, MaxWaterVertStress, SoilKactive,
                                                                                SoilKpassive, temp_coef_ah, UseArching,
                                                                                SoilPressureCoeffs.Cases(1).F_C, SoilPressureCoeffs.Cases(1).F_Su,
                                                                                SoilPressureCoeffs.Cases(1).F_Fr, SoilCombosData)
            ' Math.Max makes this pass able only to raise values. Example: Porosity 0.30 with
            ' CoreK_coef 0.35 becomes 0.35, but with CoreK_coef 0.25 it stays 0.30.
            USAPSpring.Porosity(i_stage_int) = Math.Max(USAPSpring.Porosity(i_stage_int), CoreK_coef)
            ' R gets the same floor. So after this step both R and Porosity are at least
            ' CoreK_coef.
            USAPSpring.R(i_stage_int) = Math.Max(USAPSpring.R(i_stage_int), CoreK_coef)
        End If


    End Sub
    ''' <summary>
    ''' Passive-side twin of the active discrete-anisotropy pass. The gate, the layer list and the
    ''' choice of spring set by i_iCalc are the same. Each spring is sent to the passive per-spring
    ''' routine instead.
    ''' </summary>
    Public Sub SetupPassiveEarthPressuresAnisotropicDiscrete(ByRef i_stage_int As Integer,
                                                   ByRef SoilLayers As List(Of EarthPressure.SoilLayer2),
                                                   ByRef IniStage As StageListHelpers.StageSettings,
                                                   ByRef Walls As WallAnalysis.RetainingWall,
                                                   ByRef USAP As WallAnalysis.WallSolver,
                                                   ByRef MaxWaterVertStress As Double,
                                                   ByRef i_iCalc As Integer,
                                                   ByRef SoilPressureCoeffs As SoilCodeDefaults.SoilCodeSet,
                                                   ByRef SoilCombosData As ProjectInfoHelper.ProjectInfo2)
        ' When no layer has discrete anisotropy, nothing is changed.
        If EarthPressure.SoilLayer2.SoilsHaveDiscreteAnisotropy(SoilLayers) Then
            'Update Apr 29 2016
            'List containing the indexes of the soils with ANISOTROPY
            Dim ListSoilsWithAnisotropy As New List(Of Integer)
            'populate it
            For SoilCounter As Integer = 0 To SoilLayers.Count - 1
                ' The indexes are built the same way as in the active pass and matched against
                ' each spring's SoilIndex.
                If SoilLayers(SoilCounter).AnisotropyMode = AnisotropyTypes.circular_segments Then
                    ListSoilsWithAnisotropy.Add(SoilCounter)
                End If
            Next
            'End update

            Dim SpringsDistal As Double
            SpringsDistal = USAP.GetNd

            ' The spring set is chosen here by i_iCalc, just as in the active pass. It is not
            ' chosen by whether the pressure is active or passive.
            If i_iCalc <= 1 Then


                ' Both springs at a node again share that node's AtRestT and WaterPressureO values
                ' for the stage.
                For SpringsCounter As Integer = 1 To SpringsDistal
                    'SupportBase
                    SetupPassiveEarthPressuresAnisotropicDiscreteSoilSpring(i_stage_int, USAP.ActiveSpringsA(SpringsCounter), IniStage,
                                                          USAP.AtRestT(SpringsCounter, i_stage_int),
                                                          USAP.WaterPressureO(SpringsCounter, i_stage_int),
                                                          Walls, USAP, MaxWaterVertStress, i_iCalc,
                                                          SoilPressureCoeffs, SoilLayers, ListSoilsWithAnisotropy, SoilCombosData)
                    'TOE
                    SetupPassiveEarthPressuresAnisotropicDiscreteSoilSpring(i_stage_int, USAP.ActiveSpringsB(SpringsCounter), IniStage,
                                                          USAP.AtRestT(SpringsCounter, i_stage_int),
                                                          USAP.WaterPressureO(SpringsCounter, i_stage_int),
                                                          Walls, USAP, MaxWaterVertStress, i_iCalc,
                                                          SoilPressureCoeffs, SoilLayers, ListSoilsWithAnisotropy, SoilCombosData)
                Next

                'array size expands (one more element) due to additional input of distal k
                USAP.ActiveSpringsB(SpringsDistal).R(i_stage_int) = 0.0
            Else


                For SpringsCounter As Integer = 1 To SpringsDistal
                    ' With i_iCalc above 1, the PassiveSprings set is fed the AtRestU and
                    ' WaterPressureP values for its node.
                    SetupPassiveEarthPressuresAnisotropicDiscreteSoilSpring(i_stage_int, USAP.PassiveSpringsA(SpringsCounter), IniStage,
                                                          USAP.AtRestU(SpringsCounter, i_stage_int),
                                                          USAP.WaterPressureP(SpringsCounter, i_stage_int),
                                                          Walls, USAP, MaxWaterVertStress, i_iCalc,
                                                          SoilPressureCoeffs, SoilLayers, ListSoilsWithAnisotropy, SoilCombosData)


                    SetupPassiveEarthPressuresAnisotropicDiscreteSoilSpring(i_stage_int, USAP.PassiveSpringsB(SpringsCounter), IniStage,
                                                          USAP.AtRestU(SpringsCounter, i_stage_int),
                                                          USAP.WaterPressureP(SpringsCounter, i_stage_int),
                                                          Walls, USAP, MaxWaterVertStress, i_iCalc,
                                                          SoilPressureCoeffs, SoilLayers, ListSoilsWithAnisotropy, SoilCombosData)
                Next

                'array size expands (one more element) due to additional input of distal k
                USAP.PassiveSpringsB(SpringsDistal).R(i_stage_int) = 0.0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles one spring in the passive pass. An active spring in an anisotropic soil gets a
    ''' passive wedge coefficient, and its Flow and R are then capped at that value.
    ''' </summary>
    Public Sub SetupPassiveEarthPressuresAnisotropicDiscreteSoilSpring(ByRef i_stage_int As Integer, ByRef USAPSpring As SoilMath.SoilData2,
                                                             ByRef IniStage As StageListHelpers.StageSettings,
                                                             ByRef SoilKactive As Double,
                                                             ByRef SoilKpassive As Double,
                                                             ByRef Walls As WallAnalysis.RetainingWall,
                                                             ByRef USAP As WallAnalysis.WallSolver,
                                                             ByRef MaxWaterVertStress As Double, ByRef i_iCalc As Integer,
                                                             ByRef SoilPressureCoeffs As SoilCodeDefaults.SoilCodeSet,
                                                             ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef ListSoilsWithAnisotropy As List(Of Integer),
                                                             ByRef SoilCombosData As ProjectInfoHelper.ProjectInfo2)

        ' Springs that are inactive at the stage are left unchanged.
        If Not USAPSpring.IsActive(i_stage_int) Then Exit Sub
        'Update Apr 29 2016
        If ListSoilsWithAnisotropy.Contains(USAPSpring.SoilIndex(i_stage_int)) Then
            'end Update
            Dim UseArching As Boolean = True

            ' Arching is decided by the same rules as in the active routine.
            If USAPSpring.SoilType(i_stage_int) = SoilTypes.Soil_Spring Then
                Select Case IniStage.UndrainedAnalysis
                    Case UndrainedMethod.UndrainedEffectiveStress,
                         UndrainedMethod.UndrainedEffectiveStress_UseCorrection
                        UseArching = False
                    Case UndrainedMethod.UndrainedTotalStress
                        'first check in the case that the layer is anisotropy with discrete circular segments ONLY
                        'and the undrained analysis is enabled
                        If SoilLayers(USAPSpring.SoilIndex(i_stage_int)).IsUndrained Then
                            UseArching = False
                        Else
                            'KEEP UNCHANGED
                        End If
                End Select

            End If

            Dim temp_Wamp As Double = 0.0


            Dim temp_coef_ah As Double = 0.0
            ' Here the adhesion term is switched by UseWallKpC, the passive flag, not by
            ' UseWallKaC.
            If IniStage.UseWallKpC Then
                temp_coef_ah = Walls.adhesionPerSu / FplusINF
            Else
                temp_coef_ah = 0.0
            End If
            ' The passive wedge routine also reads the sublayers of a new SoilLayer2 filled by
            ' CopyTo.
            Dim tempSoilProfiles As New EarthPressure.SoilLayer2(True)
            SoilLayers(USAPSpring.SoilIndex(i_stage_int)).CopyTo(tempSoilProfiles, True, True)

            Dim temp_FRcoeff As Double = 0.0
            ' The passive friction comes from ReturnPassiveDFR, which also takes the stage
            ' settings, unlike the active friction call.
            temp_FRcoeff = ReturnPassiveDFR(USAPSpring.VoidRatio(i_stage_int), IniStage, Walls)

            Dim temp_ForceMethod As Integer = 3
            ' The passive wedge routine takes the same arguments as the active one, with
            ' ForceMethod 3 and the Cases(1) factors.
            Dim CoreK_coef As Double = WallAnalysis2.AnalysisSettings.PassiveSoilPressureWedgeDiscreteStrengthProfs(tempSoilProfiles.SoilSublayers,
                                                                                i_iCalc, temp_FRcoeff, temp_Wamp,
                                                                                temp_ForceMethod, MaxWaterVertStress, SoilKactive,
                                                                                SoilKpassive, temp_coef_ah, UseArching,
                                                                                SoilPressureCoeffs.Cases(1).F_C, SoilPressureCoeffs.Cases(1).F_Su,
                                                                                SoilPressureCoeffs.Cases(1).F_Fr, SoilCombosData)
            ' Math.Min makes this pass able only to lower values. Example: Flow 4.0 with
            ' CoreK_coef 3.2 becomes 3.2, but with CoreK_coef 5.0 it stays 4.0.
            USAPSpring.Flow(i_stage_int) = Math.Min(USAPSpring.Flow(i_stage_int), CoreK_coef)
            ' R is capped the same way, so it ends no higher than CoreK_coef.
            USAPSpring.R(i_stage_int) = Math.Min(USAPSpring.R(i_stage_int), CoreK_coef)
        End If
    End Sub




    ''' <summary>
    ''' Copies each spring's R into its Porosity at this stage, for node springs A and B from 1 to
    ''' GetNd. i_Wij of 1 or less picks the ActiveSprings set; a larger value picks the
    ''' PassiveSprings set.
    ''' </summary>
    Public Sub PassSpringReactionsToSa(ByRef i_stage_int As Integer, ByVal uSAP As WallAnalysis.WallSolver, ByRef i_Wij As Integer)

        If i_Wij <= 1 Then

            For SpringCounter As Integer = 1 To uSAP.GetNd
                uSAP.ActiveSpringsA(SpringCounter).Porosity(i_stage_int) = uSAP.ActiveSpringsA(SpringCounter).R(i_stage_int)
                uSAP.ActiveSpringsB(SpringCounter).Porosity(i_stage_int) = uSAP.ActiveSpringsB(SpringCounter).R(i_stage_int)
            Next

        Else

            For SpringCounter As Integer = 1 To uSAP.GetNd
                uSAP.PassiveSpringsA(SpringCounter).Porosity(i_stage_int) = uSAP.PassiveSpringsA(SpringCounter).R(i_stage_int)
                uSAP.PassiveSpringsB(SpringCounter).Porosity(i_stage_int) = uSAP.PassiveSpringsB(SpringCounter).R(i_stage_int)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Copies each spring's Porosity into its Overburden at this stage, on the side chosen by i_Wij
    ''' in the same way. When it is called before a stage's changes, Overburden keeps the values as
    ''' they were before those changes.
    ''' </summary>
    Public Sub PassSpringSaToSaInitial(ByRef i_stage_int As Integer, ByVal uSAP As WallAnalysis.WallSolver, ByRef i_Wij As Integer)

        If i_Wij <= 1 Then

            For SpringCounter As Integer = 1 To uSAP.GetNd
                uSAP.ActiveSpringsA(SpringCounter).Overburden(i_stage_int) = uSAP.ActiveSpringsA(SpringCounter).Porosity(i_stage_int)
                uSAP.ActiveSpringsB(SpringCounter).Overburden(i_stage_int) = uSAP.ActiveSpringsB(SpringCounter).Porosity(i_stage_int)
            Next

        Else

            For SpringCounter As Integer = 1 To uSAP.GetNd
                uSAP.PassiveSpringsA(SpringCounter).Overburden(i_stage_int) = uSAP.PassiveSpringsA(SpringCounter).Porosity(i_stage_int)
                uSAP.PassiveSpringsB(SpringCounter).Overburden(i_stage_int) = uSAP.PassiveSpringsB(SpringCounter).Porosity(i_stage_int)
            Next

        End If


    End Sub

    ''' <summary>
    ''' Builds, for every support after index 0, the largest and smallest reaction over all steps
    ''' and several peak ratios with the step where each occurs. It also raises
    ''' designSection.MaxDemand to the largest StressCheckMax found.
    ''' </summary>
    Public Sub Calculate_RsupportEnvelopes(ByRef Members As List(Of SoilReinforcement.Support),
                                               ByRef designSection As SummaryTableBuilder.DesignSection,
                                               ByRef LogFile As FileUtilities.LogFile)

        Dim i_count As Integer


        ' Needs at least two entries. Index 0 is never visited, so a list holding only one entry
        ' leaves every support untouched.
        If Members.Count - 1 >= 1 Then

            ' Rmax and Rmin both start at 0. So Rmax can never end below 0 and Rmin can never end
            ' above 0. Example: axial forces 4 and 7 give Rmax 7 but Rmin 0.
            For i_count = 1 To Members.Count - 1
                Members(i_count).Rmax = 0.0
                Members(i_count).Rmin = 0.0
            Next

            'Reaction max min
            Dim UpperList As Integer = Members(1).IsActive.GetUpperBound(1)

            ' FE pass: for raker, tieback and unloading supports that have FemResults, Rmax is
            ' raised to the largest child support p over the steps.
            If designSection.UseFE() Then

                For i_count = 1 To Members.Count - 1
                    ' Types 2, 0 and 7 are the only ones that get the child-support pass. Every
                    ' other type takes its envelope from AxialForces, and from the FE values when
                    ' UseFE is set.
                    If (Members(i_count).Type = SectionType.Angel) Or (Members(i_count).Type = SectionType.Tieback) Or (Members(i_count).Type = SectionType.Unloading) Then
                        If Not Members(i_count).FemResults Is Nothing Then


                            'find max R
                            For iRow As Integer = 1 To UpperList

                                ' A failure on any row, for example a missing child support, is
                                ' dropped, and only that row is skipped.
                                Try
                                    Members(i_count).Rmax = Math.Max(Members(i_count).Rmax, Members(i_count).ChildSupports(iRow).p)
                                Catch ex As Exception

                                End Try

                            Next
                        End If
                    End If
                Next
            End If

            ' Conventional pass: Rup counts toward Rmax only for rows whose child support has a
            ' MAPE array.
            If designSection.UseConventional Then

                For i_count = 1 To Members.Count - 1
                    If (Members(i_count).Type = SectionType.Angel) Or (Members(i_count).Type = SectionType.Tieback) Or (Members(i_count).Type = SectionType.Unloading) Then
                        If Not Members(i_count).ChildSupports Is Nothing Then

                            'find max R
                            For iRow As Integer = 1 To UpperList

                                Try
                                    If Not Members(i_count).ChildSupports(iRow).MAPE Is Nothing Then
                                        Members(i_count).Rmax = Math.Max(Members(i_count).Rmax, Members(i_count).ChildSupports(iRow).Rup)
                                    End If
                                Catch ex As Exception

                                End Try

                            Next
                        End If

                    End If
                Next
            End If

            ' The three peak trackers are cleared for each support. The per-step StressCheck and
            ' SubgradeReactions arrays are not cleared, so they keep what they held on entry.
            For i_count = 1 To Members.Count - 1
                Members(i_count).StressCheckMax = 0.0
                Members(i_count).StressLimitB = 0.0
                Members(i_count).LoadFactor = 0.0


                For i_stepR As Integer = 1 To UpperList
                    ' Only steps where the support is active add to the envelope and the peaks.
                    If Members(i_count).IsActive(i_stepR) Then
                        ' Example: active-step forces 5, 12 and -3 give Rmax 12 and Rmin -3.
                        Members(i_count).Rmax = Math.Max(Members(i_count).Rmax, Members(i_count).AxialForces(i_stepR))
                        Members(i_count).Rmin = Math.Min(Members(i_count).Rmin, Members(i_count).AxialForces(i_stepR))

                        ' With FE results enabled, the step's FE extremes from ReturnFmax and
                        ' ReturnFmin can widen the range past the axial force.
                        If designSection.UseFE() Then
                            Members(i_count).Rmax = Math.Max(Members(i_count).Rmax, Members(i_count).ReturnFmax(i_stepR, True))
                            Members(i_count).Rmin = Math.Min(Members(i_count).Rmin, Members(i_count).ReturnFmin(i_stepR))
                        End If
                        If designSection.UseConventional Then
                            If (Members(i_count).Type = SectionType.Angel) Or (Members(i_count).Type = SectionType.Tieback) Or (Members(i_count).Type = SectionType.Unloading) Then
                                If Not Members(i_count).ChildSupports Is Nothing Then
                                    Try
                                        If Not Members(i_count).ChildSupports(i_stepR).MAPE Is Nothing Then

                                            'MODIFY: August 24 2017
                                            'problem for members for which there are more than one rovEarthLoad per  iteration step
                                            Dim NiPoint As Integer = GeometryHelpers.Array_FindMaxPoint(Members(i_count).ChildSupports(i_stepR).MAPE)
                                            ' Only a peak that lies past index 1 is used. If the
                                            ' largest MAPE value is at index 1, the step's ratios
                                            ' stay as they were.
                                            If NiPoint > 1 Then
                                                ' The ratio is MAPE over F at the peak point.
                                                ' Example: MAPE 30 and F 20 give 1.5.
                                                Dim temp_F As Double = Members(i_count).ChildSupports(i_stepR).F(NiPoint)
                                                If temp_F > 0.0 Then
                                                    temp_F = Members(i_count).ChildSupports(i_stepR).MAPE(NiPoint) / temp_F
                                                Else
                                                    ' When F is zero or negative, the ratio becomes
                                                    ' infinite. The Math.Max calls below then carry
                                                    ' infinity into SubgradeReactions and StressCheck
                                                    ' for that step.
                                                    temp_F = FplusINF
                                                End If

                                                ' Raises the step's values and never lowers them.
                                                ' Example: a stored 1.2 and a ratio of 1.5 give 1.5.
                                                ' StressCheck is then lifted to at least the same
                                                ' value.
                                                Members(i_count).SubgradeReactions(i_stepR) = Math.Max(Members(i_count).SubgradeReactions(i_stepR), temp_F)
                                                Members(i_count).StressCheck(i_stepR) = Math.Max(Members(i_count).StressCheck(i_stepR), Members(i_count).SubgradeReactions(i_stepR))
                                            End If
                                            'END MODIFY
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If


                            End If
                        End If

                        ' Because the test is >=, a tie moves the recorded step to the later one.
                        ' Example: StressCheck of 0.8 at steps 2 and 5 leaves StageCountA at 5.
                        If Members(i_count).StressCheck(i_stepR) >= Members(i_count).StressCheckMax Then
                            Members(i_count).StressCheckMax = Math.Max(Members(i_count).StressCheckMax, Members(i_count).StressCheck(i_stepR))
                            Members(i_count).StageCountA = i_stepR
                        End If

                        ' StageCountC records the step with the largest SubgradeReactions, and on
                        ' a tie it takes the later step.
                        If Members(i_count).SubgradeReactions(i_stepR) >= Members(i_count).StressLimitB Then
                            Members(i_count).StressLimitB = Math.Max(Members(i_count).StressLimitB, Members(i_count).SubgradeReactions(i_stepR))
                            Members(i_count).StageCountC = i_stepR
                        End If

                        ' SafetyFactor receives the step index where UtilizationStr peaks, not a
                        ' ratio. LoadFactor holds that peak value.
                        If Members(i_count).UtilizationStr(i_stepR) >= Members(i_count).LoadFactor Then
                            Members(i_count).LoadFactor = Math.Max(Members(i_count).LoadFactor, Members(i_count).UtilizationStr(i_stepR))
                            Members(i_count).SafetyFactor = i_stepR
                        End If
                    End If
                Next

                ' MaxDemand is not reset here. It keeps the larger of its value on entry and each
                ' support's StressCheckMax.
                designSection.MaxDemand = Math.Max(designSection.MaxDemand, Members(i_count).StressCheckMax)

                ' Both messages are written once per support inside the loop. The second one shows
                ' the running MaxDemand up to that support.
                If Not LogFile Is Nothing Then
                    LogFile.WriteMSG(": Supports Forces Envelope Calculated")
                End If

                If Not LogFile Is Nothing Then
                    LogFile.WriteMSG(": Max stress ratio recorded = " & designSection.MaxDemand)
                End If


            Next
        End If


    End Sub


    ''' <summary>
    ''' Widens six running envelopes, indexed by support and step, with each active support's axial
    ''' force and its two end forces FxST and FxEND. Each call can only extend the range already
    ''' stored, so the caller owns the arrays, sizes them and sets their starting values.
    ''' </summary>
    Public Sub Calculate_RsupportMaxMin(ByRef _Members As List(Of SoilReinforcement.Support),
                                        ByRef _BorishSprings As List(Of StageListHelpers.StageSettings),
                                        ByRef MaxRQ As Double(,),
                                        ByRef MinRQ As Double(,),
                                        ByRef MaxRST As Double(,),
                                        ByRef minRST As Double(,),
                                        ByRef MaxREND As Double(,),
                                        ByRef minREND As Double(,),
                                        ByRef SkipFEMresearch As Boolean)


        'MaxRQ 
        'minRQ

        'MaxRST 
        'minRST

        'MaxREND 
        'minREND

        If _Members.Count <> 0 Then
            ' All failures are caught and dropped together. If something fails partway, for
            ' example an index outside the arrays, the update stops silently and the entries
            ' already updated keep their values.
            Try

                Dim mem_i As Integer
                Dim spri As Integer
                ' The step count comes from the first support and is used for every support.
                ' _BorishSprings is indexed by the same step number.
                Dim UpperBound As Integer = _Members(1).IsActive.GetUpperBound(1)

                For mem_i = 1 To _Members.Count - 1
                    For spri = 1 To UpperBound
                        If _Members(mem_i).IsActive(spri) Then

                            ' A step is skipped only when both its SpringIsCalculated flag and
                            ' SkipFEMresearch are True. If either one is False, the step counts.
                            If Not (_BorishSprings.Item(spri).SpringIsCalculated And SkipFEMresearch) Then

                                ' Example: a stored MaxRQ of 10 with a force of 8 stays 10, while
                                ' a stored MinRQ of 2 becomes 2 only if the force is 2 or more.
                                MaxRQ(mem_i, spri) = Math.Max(MaxRQ(mem_i, spri), _Members(mem_i).AxialForces(spri))
                                MinRQ(mem_i, spri) = Math.Min(MinRQ(mem_i, spri), _Members(mem_i).AxialForces(spri))

                                ' The start-end force envelopes use the same max and min logic as
                                ' the axial force envelope.
                                MaxRST(mem_i, spri) = Math.Max(MaxRST(mem_i, spri), _Members(mem_i).FxST(spri))
                                minRST(mem_i, spri) = Math.Min(minRST(mem_i, spri), _Members(mem_i).FxST(spri))

                                MaxREND(mem_i, spri) = Math.Max(MaxREND(mem_i, spri), _Members(mem_i).FxEND(spri))
                                minREND(mem_i, spri) = Math.Min(minREND(mem_i, spri), _Members(mem_i).FxEND(spri))

                            End If


                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
        End If


    End Sub


#End Region


    ''' <summary>SoilData2.SoilType of a spring whose soil an undrained analysis concerns: the clay (1), as
    ''' the spring routines number the soil types (0 sand, 1 clay)</summary>
    Private Enum SoilTypes
        Soil_Spring = 1
    End Enum
    ''' <summary>Support.Type codes as the support form lists them (0 tieback, 2 raker, the angled support);
    ''' the unloading support has no code there: numbered on after the form's last (6), a guess</summary>
    Private Enum SectionType
        Tieback = 0
        ''' <summary>
        ''' The envelope routines treat Angel, Tieback and Unloading alike, and they are the only
        ''' types given the child-support checks.
        ''' </summary>
        Angel = 2
        Unloading = 7
    End Enum
    ''' <summary>Stage.UndrainedAnalysis: 0 drained, 3 undrained total stress (as the stage checks read it)</summary>
    Private Enum UndrainedMethod
        ''' <summary>
        ''' For a spring of soil type 1, both effective-stress methods (1 and 2) turn arching off,
        ''' whatever the layer's own IsUndrained flag says.
        ''' </summary>
        UndrainedEffectiveStress = 1
        UndrainedEffectiveStress_UseCorrection = 2
        ''' <summary>
        ''' Turns arching off only for a spring whose layer is marked IsUndrained.
        ''' </summary>
        UndrainedTotalStress = 3
    End Enum
End Module
