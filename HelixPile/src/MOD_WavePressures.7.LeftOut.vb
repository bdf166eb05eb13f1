Partial Module MOD_WavePressures



    Partial Public Class WaveAnalysisSettings


        ' Design method for calculating the retreating wave pressures.
        ' 1: Use the same change between hmin and hc as is used in the HELCOM formulation. 
        '    This assumes that it will be the same retreating wave pressures distribution on both sides of the wall, with the total retreating wave pressure height hc-0.25 hmin + Hmax
        ' 2. Use the same total wave pressure height: hmin + hc + Hmax. Calculate the approaching and the retreating wave pressures using the original formulas.

        ''' <summary>
        ''' For stage MyN, this finds which side waves act on, the overtopping flow, and the wave
        ''' pressures and base pressure stored in Wres. If requested, it then scales them by the
        ''' design wave factor.
        ''' </summary>
        Public Sub CalculateWavePressuresSideWalls(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection,
                                                   ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef Wres As WallAnalysis.WallSolver, ByRef P3 As CountryLookup.ProjectModel,
                                                   AmplifyWavePressures As Boolean, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, UseStandardFactor As Boolean, StandardFactor As Double)

            If Not EnableQuayModule Then Exit Sub

            Dim BAT As StageListHelpers.StageSettings = DS.Stages(MyN)

            Dim zg_L As Double = ModMain.Y_Surface(Wres.RES.x, BAT) ' Ground level on the left side of wall
            Dim zg_R As Double = zg_L 'Ground level on the right side of wall

            ' If the wall top is at or below ground on both sides, waves have nothing to act on,
            ' so the stage is skipped.
            If Wres.RES.Top <= Math.Min(zg_R, zg_L) Then Exit Sub

            Dim dz_wave As Double = 0 'Extra vertical distance for high wave pressures

            Dim zw_L As Double = MODwater.Y_water(MyN, BAT.WaterData, Wres.RES.x, Wres.RES.x) ' water level on the left side of the wall
            ' Both sides share one water level and one ground level, and dz_wave is 0. So the side
            ' test below depends only on the sign of Cos_a and on whether water stands above
            ' ground.
            Dim zw_R As Double = zw_L ' water level on the right side of the wall. Make same as on left side.

            With MyXML
                .Add_SimpleText("Examine wave pressures for stage " & BAT.Name)
                .Add_SimpleEqual("EL", "wL", Math.Round(zw_L, 3), DS.ProjectInfo.UnitL & " water level of left side")
                .Add_SimpleEqual("EL", "wR", Math.Round(zw_R, 3), DS.ProjectInfo.UnitL & " water level of right side")
            End With

            Dim zGmax_L As Double = zg_L

            Dim angleLeft As Double = ToRadians(BAT.WaveSettings.ReferenceDepth)
            ' Adding pi flips the sign of Cos_a, so a wave given for the right side comes out
            ' negative and is routed to the right-side branch.
            If BAT.WaveSettings.Side = 2 Then angleLeft += Math.PI ' For right side the angle is reversed. This will make positive values when the wave comes from the left side.

            ' The sign of Cos_a picks the side. For example, a 30° wave on a wall whose axis is 0
            ' rad gives Cos_a ≈ 0.866, which counts as the left side.
            Dim Cos_a As Double = Math.Cos(angleLeft - Wres.RES.Thickness)

            ' Rounded |Cos_a| of 0.1 or less means the wave is within about 6 degrees of
            ' perpendicular to the wall axis (acos 0.1 ≈ 84.3°). Such waves are treated as having
            ' no effect, and q_overtop is not set here for this stage.
            If Math.Abs(Math.Round(Cos_a, 3)) <= 0.1 Then Exit Sub 'Corresponds to a 90 degree angle between the wave direction and the wall orientation.

            'Determine if wave is coming from left or right
            Dim waveComeFromLeft As Boolean = False
            Dim waveComeFromRight As Boolean = False
            ' If the water is at or below ground level, both flags stay False and no pressures are
            ' applied. Only one flag can be True, because the sign of Cos_a chooses a single
            ' branch.
            If Cos_a > 0 Then
                If zw_L + dz_wave > zg_L Then
                    waveComeFromLeft = True
                ElseIf zw_L > zGmax_L Then
                    waveComeFromLeft = True
                End If
            Else
                If zw_R + dz_wave > zg_R Then
                    waveComeFromRight = True
                ElseIf zw_R > zGmax_L Then
                    waveComeFromRight = True
                End If
            End If

            Try
                'Calculate the low and high wave pressures
                'Change the water pressure where the difference is highest. I.e. where the height_wave - zG is largest

                Dim sea_dark_right As Integer = 1
                Dim zw_wave As Double
                Dim zGmax_Wave As Double
                If waveComeFromLeft And Not waveComeFromRight Then
                    zw_wave = zw_L
                    zGmax_Wave = zg_L
                    sea_dark_right = -1
                End If
                If Not waveComeFromLeft And waveComeFromRight Then
                    zw_wave = zw_R
                    zGmax_Wave = zg_R
                    sea_dark_right = 1
                End If
                If waveComeFromLeft And waveComeFromRight Then
                    ' When both flags are set, a zero or negative result chooses the right side.
                    If WaterTypeDirectionLeft(BAT) > 0 Then ' Greates water level on the left side
                        ' Wave coming from left side is above the right side
                        'Wave is coming from left side. We are designing for the left side
                        zw_wave = zw_L
                        zGmax_Wave = zg_L
                        sea_dark_right = -1
                    Else
                        ' Wave coming from right side is above the left side
                        'Wave is coming from right side. We are designing for the right side
                        zw_wave = zw_R
                        zGmax_Wave = zg_R
                        sea_dark_right = 1
                    End If
                End If

                ' Any failure inside the overtopping calculation is caught here, so the pressure
                ' steps below still run. A stored -1 marks a failed rate, not a real flow.
                Wres.ValuesCe(MyN) = OvertopFlowRate(MyN, DS, Wres, zw_wave, zGmax_Wave, MyXML, sea_dark_right, Wres.IndexesCf(MyN), P3)

            Catch ex As Exception
                Wres.ValuesCe(MyN) = -1 'Something went wrong in the calculation

            End Try

            ' The angle is always between 0 and pi/2, whichever side the wave comes from. For
            ' example, Cos_a = -0.5 gives 1.047 rad (60°).
            Dim beta_WaveL = Math.Acos(Math.Abs(Cos_a)) 'Positive value. Angle of the wave in radians.

            'Calculate wave pressures for the left side
            If waveComeFromLeft Then

                Dim SideMultiplier = 1
                If Cos_a < 0 Then SideMultiplier = -1 'Wave comes from the left side or towards left side when Cos_a > 0
                'If Cos_a = 0 then wave is parallel to the wall and has no impact.

                If SideMultiplier <> 0 Then

                    Dim twz_Wave_L As Double
                    Dim twz_Retreating_L As Double

                    Dim HighWaveBaseL As Double 'Corresponds to the high approaching wave pressure
                    Dim LowWaveBaseL As Double 'Corresponds to the low retreating wave pressure. Assume this has negative value. pw_base

                    Dim Hmax As Double
                    Dim Hm As Double
                    Dim LambdaM As Double
                    Dim Tm As Double
                    Dim Hs As Double
                    Dim Ts As Double
                    Dim LambdaL As Double
                    Dim HsL As Double

                    'Calculate base values for wave pressures
                    GenerateWavePressureBaseValues(MyN, DS, Wres, zw_L, zg_L, MyXML, -1, Hmax, Hs, LambdaL,
                                                       Ts, HsL, Tm, Hm, DesignMethod, LambdaM, HighWaveBaseL, LowWaveBaseL, P3, beta_WaveL)

                    'Apply the wave pressures to the wall on the left side Wres.twz_wave_L, Wres.twz_ReturnWave_L 
                    If SideMultiplier = 1 Then 'High wave pressures. Approaching wave from left side.

                        If Not MyXML Is Nothing Then
                            MyXML.Add_SimpleText("Apply high wave pressures on left side")
                        End If

                        ApplyWavePressuresLeft(MyN, Wres, Hmax, Hs, LambdaL, Ts, HsL)
                        Wres.ValuesCc(MyN) = HighWaveBaseL
                    ElseIf SideMultiplier = -1 Then 'Low wave pressure. Wave is retreating

                        If Not MyXML Is Nothing Then
                            MyXML.Add_SimpleText("Apply retreating wave pressures on left side")
                        End If

                        ' For the retreating case this passes the water level in place of Hmax,
                        ' and negated Tm and LambdaM.
                        ApplyWavePressuresLeft(MyN, Wres, zw_L, Hm, LambdaL, -Tm, -LambdaM)
                        ' Unless uplift is assumed, the retreating base pressure changes sign
                        ' before it is stored. For example, -12 becomes 12.
                        If Not LowWaveBaseAssumeUplift Then LowWaveBaseL *= -1
                        Wres.ValuesCc(MyN) = LowWaveBaseL
                    End If

                End If

            End If

            'Calculate wave pressures for the right side
            If waveComeFromRight Then

                'Change the water pressure where the difference is highest. I.e. where the height_wave - zG is largest
                Dim SideMultiplier As Integer = WaterTypeDirectionRight(BAT)

                If SideMultiplier <> 0 Then

                    Dim twz_Wave_R As Double 'Calculated wave pressure for the right side. Use in calculating base pressure 
                    Dim twz_Retreating_R As Double 'Calculated retreating pressure for right side

                    Dim HighWaveBaseR As Double 'Base wave pressure on the right side
                    Dim LowWaveBaseR As Double 'Retreating wave pressure for the right side

                    'Hmax, Hs and Ts values for right side
                    Dim Hmax As Double
                    Dim Hm As Double
                    Dim LambdaM As Double
                    Dim Tm As Double
                    Dim Hs As Double
                    Dim Ts As Double
                    Dim LambdaR As Double
                    Dim HsR As Double

                    'Calculate base values for wave pressures
                    GenerateWavePressureBaseValues(MyN, DS, Wres, zw_R, zg_R, MyXML, 1, Hmax, Hs, LambdaR, Ts, HsR, Tm, Hm,
                                                   DesignMethod, LambdaM, HighWaveBaseR, LowWaveBaseR, P3, beta_WaveL)

                    'Apply the wave pressures to the wall on the right side Wres.twz_wave_R, Wres.twz_ReturnWave_R 
                    If SideMultiplier = 1 Then 'High wave pressures. Approaching wave from right side.

                        If Not MyXML Is Nothing Then
                            MyXML.Add_SimpleText("Apply high wave pressures on right side")
                        End If

                        ApplyWavePressuresLeft(MyN, Wres, Hmax, Hs, LambdaR, Ts, HsR)
                        Wres.ValuesCc(MyN) = HighWaveBaseR
                    ElseIf SideMultiplier = -1 Then 'Low wave pressure. Wave is retreating

                        If Not MyXML Is Nothing Then
                            MyXML.Add_SimpleText("Apply retreating wave pressures on right side")
                        End If

                        ApplyWavePressuresLeft(MyN, Wres, zw_L, Hm, LambdaR, -Tm, -LambdaM)
                        If Not LowWaveBaseAssumeUplift Then LowWaveBaseR *= -1
                        Wres.ValuesCc(MyN) = LowWaveBaseR
                    End If


                End If

            End If


            'Amplify the wave pressures
            If AmplifyWavePressures Then

                ' The unfavourable factor is also used as the favourable one, so both directions
                ' are scaled alike.
                Dim LF_waveUnFav = tempUserCode.Cases(0).ReturnWaveFactorUnfavorable(False, True)
                Dim LF_waveFav = LF_waveUnFav
                If UseStandardFactor Then
                    ' Amplify back to characteristic value
                    LF_waveUnFav *= 1 / StandardFactor
                    LF_waveFav *= 1 / StandardFactor
                End If

                If Not MyXML Is Nothing Then
                    MyXML.Add_SimpleEqual("LF", "wave.pressures", Math.Round(LF_waveUnFav, 3), " multiplier for waver pressures")
                End If

                AmplifyStageWavePressures(LF_waveUnFav, LF_waveFav, Wres, MyN)

            End If

        End Sub

    End Class

End Module
