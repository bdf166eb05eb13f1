' Computes lateral driving pressures on a wall and writes them into the per-load resistance arrays
' of the soil column springs. FHWA_DistributePressures fills a band of springs, indexed from the
' excavation side down to an end elevation index, with a pressure that grows with depth, using
' either a single-level or a multilevel formula. Drive_Schabel1982 first sets the excavation
' elevations, the pressure indices and AhVal. It then works out a dynamic driving stress at the
' excavation bottom by one of four routes and logs each step of the calculation to
' fsDriveDynamicSoil. Finally it hands the surface and excavation-bottom pressures to
' Drive_PlaceTrapezoidalPressures, which places them on the springs.
Partial Friend Module SoilSpringSetup

    ''' <summary>
    ''' Writes FHWAValue times Load into slot LoadingIndex of each spring from ExcavationSideIndx
    ''' through PressureELendIndex; apart from those spring values it changes none of its ByRef
    ''' arguments. The single-level formula is used when ActiveLoadIndx is 0, and the multilevel
    ''' formula, which also takes KsNum, when it is above the resource integer at index 1. Any other
    ''' value leaves the springs untouched. SupportingWall chooses the active or the passive spring
    ''' set.
    ''' </summary>
    Public Sub FHWA_DistributePressures(ByRef ActiveLoadIndx As Integer, ByRef teData As WallAnalysis.WallSolver, ByRef LoadingIndex As Integer, ByRef Load As Double, ByRef SupportingWall As Integer, ByRef ExcavationSideIndx As Integer,
                                        ByRef PressureELendIndex As Integer, ByRef AhVal As Double, ByRef oValEL As Double, ByRef KsNum As Double, ByRef PrevTrapPresExist As Boolean)
        'Apply Load to the Soil Column Springs - FHWA Method
        Dim FHWAValue As Double
        Dim DepthCalc As Double
        Dim k As Integer

        Select Case ActiveLoadIndx

            '-------------------------------------------------------------------------------------------------
            'Single Level Pressures
            '-------------------------------------------------------------------------------------------------
            Case 0

                ' A SupportingWall at or below the resource integer at index 1 selects the active
                ' springs, and anything higher selects the passive springs; the multilevel case
                ' below tests the same way.
                If SupportingWall <= BinaryResources.GetInt(1) Then
                    For k = ExcavationSideIndx To PressureELendIndex
                        ' Depth is measured down from the elevation at ExcavationSideIndx, so the
                        ' first spring gets depth zero. If that elevation is 100 and the spring at
                        ' k sits at 94, the depth is 6.
                        DepthCalc = teData.RES.EL(ExcavationSideIndx) - teData.RES.EL(k)
                        FHWAValue = FHWA_PER_SINGLE(AhVal, oValEL, DepthCalc, PrevTrapPresExist)
                        ' The loaded value overwrites whatever this load slot held before; it is
                        ' not added to it.
                        teData.ActiveSpringsA(k).R(LoadingIndex) = FHWAValue * Load

                        ' Every spring except the last in the band copies the A value into its B
                        ' twin, so the spring at PressureELendIndex gets an A value only.
                        If k < PressureELendIndex Then
                            teData.ActiveSpringsB(k).R(LoadingIndex) = teData.ActiveSpringsA(k).R(LoadingIndex)
                        End If
                    Next

                Else
                    For k = ExcavationSideIndx To PressureELendIndex
                        DepthCalc = teData.RES.EL(ExcavationSideIndx) - teData.RES.EL(k)
                        FHWAValue = FHWA_PER_SINGLE(AhVal, oValEL, DepthCalc, PrevTrapPresExist)
                        teData.PassiveSpringsA(k).R(LoadingIndex) = FHWAValue * Load

                        If k < PressureELendIndex Then
                            teData.PassiveSpringsB(k).R(LoadingIndex) = teData.PassiveSpringsA(k).R(LoadingIndex)
                        End If
                    Next
                End If


                '-------------------------------------------------------------------------------------------------
                'Multilevel Pressures
                '-------------------------------------------------------------------------------------------------
            Case Is > BinaryResources.GetInt(1)

                If SupportingWall <= BinaryResources.GetInt(1) Then
                    For k = ExcavationSideIndx To PressureELendIndex
                        DepthCalc = teData.RES.EL(ExcavationSideIndx) - teData.RES.EL(k)
                        ' Same loop as the single-level case, but KsNum goes into the multilevel
                        ' formula as well.
                        FHWAValue = FHWA_PER_MULT(AhVal, oValEL, KsNum, DepthCalc, PrevTrapPresExist)
                        teData.ActiveSpringsA(k).R(LoadingIndex) = FHWAValue * Load

                        If k < PressureELendIndex Then
                            teData.ActiveSpringsB(k).R(LoadingIndex) = teData.ActiveSpringsA(k).R(LoadingIndex)
                        End If
                    Next

                Else
                    For k = ExcavationSideIndx To PressureELendIndex
                        DepthCalc = teData.RES.EL(ExcavationSideIndx) - teData.RES.EL(k)
                        FHWAValue = FHWA_PER_MULT(AhVal, oValEL, KsNum, DepthCalc, PrevTrapPresExist)
                        teData.PassiveSpringsA(k).R(LoadingIndex) = FHWAValue * Load

                        If k < PressureELendIndex Then
                            teData.PassiveSpringsB(k).R(LoadingIndex) = teData.PassiveSpringsA(k).R(LoadingIndex)
                        End If
                    Next
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Produces the active driving stress at the excavation bottom, then places the trapezoidal
    ''' pressures on the springs. The whole calculation and placement run only when AhVal, as set by
    ''' SetExcavationLevelsAndIndexes, differs from the resource double at index 8. Along the way
    ''' every intermediate value is logged to fsDriveDynamicSoil as a readable equation.
    ''' </summary>
    Public Sub Drive_Schabel1982(ByRef LoadGroupIndex As Integer, ByRef BternPresSettings As SummaryTableBuilder.DesignSection, ByRef InputsWall As ProjectInfoHelper.ProjectInfo2, ByRef teData As WallAnalysis.WallSolver, ByRef TempSoilProp As StageListHelpers.StageSettings,
                                 ByRef Profile As FlowBoundaryHelpers.AnalysisOptions, ByRef Ws As List(Of SoilReinforcement.Support), ByVal ds As BoringHelpers.Boring,
                                 ByRef Supports As List(Of EarthPressure.SoilLayer2), ByRef Bounds As SoilCodeDefaults.SoilCodeSet, ByRef SupportingWallInde As Integer, ByVal isSeismic As Boolean,
                                 ByRef flagIsExternalSeismic As Boolean, ByRef fsDriveDynamicSoil As FormulaFormatting.FractionBuilder,
                                 ByRef SeismicLoad As Boolean, ByRef SlopeAngle As Double, ByRef PropsSoils As WallAnalysis.RetainingWall,
                                 ByVal wnResults As FileUtilities.LogFile, ByRef trLT As CountryLookup.ProjectModel)


        'DETERMINE ACTIVE & PASSIVE PRESSURES DISTRIBUTIONS
        Dim SuppWall As Integer             'Used As Wall Index For Supports (nails/tiebacks/struts), As they can be multilevel on a PER wall basis

        ' All three indices are set to one resource value first and then filled by
        ' SetExcavationLevelsAndIndexes.
        Dim ExcavationSideIndx As Integer   'Side of Excavation Index
        Dim PressureELstartIndex As Integer 'Start ELevation Index For the Pressure
        Dim PressureELendIndex As Integer   'End ELevation Index For the Pressure

        Dim ExcavationEL As Double
        Dim WallTopEL As Double
        Dim TopNailelevation As Double
        Dim BottomNailElevation As Double
        Dim AhVal As Double
        Dim KhFactor As Double
        Dim SurfverticalPress As Double
        Dim DrivePressAtExcavationBottomActive As Double
        Dim DrivePressAtExcavationBottomPassive As Double
        Dim FsDriveTemp As Double
        Dim FsDrivePressTempAtExcBotViewable As Double


        '-------------------------------------------------------------------
        'Write Message and Set Indices of Pressures
        '-------------------------------------------------------------------
        If Not wnResults Is Nothing Then
            wnResults.WriteMSG(TextDecoder.Decode("", 62093))
        End If

        ' SuppWall starts at -1 so that no wall counts as the support wall until
        ' GetTopBottomSupportElevations runs.
        SuppWall = -1

        PressureELstartIndex = BinaryResources.GetInt(1)
        PressureELendIndex = BinaryResources.GetInt(1)
        ExcavationSideIndx = BinaryResources.GetInt(1)

        'Calculate Pressure
        KhFactor = BinaryResources.GetDouble(9) + (Math.Sin(SlopeAngle))
        '-------------------------------------------------------------------------------------------------------
        fsDriveDynamicSoil.Add_SimpleText(TextDecoder.Decode("", 62093))

        'Set Excavation & Pressure Levels and Pressure Indices
        SetExcavationLevelsAndIndexes(TempSoilProp, teData, ExcavationEL, WallTopEL, AhVal, ExcavationSideIndx, PressureELendIndex, PressureELstartIndex)

        ' When AhVal equals this resource value, no drive pressure is computed or placed, and only
        ' the two log lines written above remain.
        If Not AhVal = BinaryResources.GetDouble(8) Then

            'Get the Nail length/supporting wall index and supporting wall top and bottom elevations
            Call GetTopBottomSupportElevations(Ws, LoadGroupIndex, SupportingWallInde, TopNailelevation, BottomNailElevation, ExcavationEL, WallTopEL, SuppWall)

            ' The surface pressure and the passive excavation-bottom pressure both use AhVal times
            ' the same resource factor, so they start out equal.
            SurfverticalPress = AhVal * BinaryResources.GetDouble(82)
            DrivePressAtExcavationBottomPassive = AhVal * BinaryResources.GetDouble(82)
            '-------------------------------------------------------------------------------------------------------
            FsDriveTemp = BinaryResources.GetDouble(237)

            ' For unit systems above the resource integer at index 0, the base coefficient is
            ' scaled by the stress unit converter times a resource constant, so FsDriveTemp is
            ' expressed in the project's units.
            If InputsWall.UnitSystem > BinaryResources.GetInt(0) Then
                FsDrivePressTempAtExcBotViewable = UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(0), InputsWall.UnitSystem) * BinaryResources.GetDouble(448)
                FsDriveTemp *= FsDrivePressTempAtExcBotViewable
            End If

            ' This chooses between a computed coefficient (seismic, liquefaction or ratio route)
            ' and a user-entered one.
            If Not TempSoilProp.UseUserDriveStress Then
                fsDriveDynamicSoil.Add_SimpleText(TextDecoder.Decode("", 61134))
                fsDriveDynamicSoil.Add_SimpleEqual(TextDecoder.Decode("", 58608), TextDecoder.Decode("", 59333), Math.Round(FsDriveTemp, BinaryResources.GetInt(16)), TextDecoder.Decode("", 59718))
                fsDriveDynamicSoil.Add_SimpleEqual(TextDecoder.Decode("", 61386), TextDecoder.Decode("", 63404), Math.Round(AhVal, BinaryResources.GetInt(2)), InputsWall.Panel)

                If SeismicLoad Then

                    'Write the message Dynamic Excavation Surface Load = Active Seismic Driving (Schnabel et al. 1982) Stress
                    DrivePressAtExcavationBottomActive = FsDriveTemp * AhVal
                    ' Values are rounded only for the log, and the unrounded
                    ' DrivePressAtExcavationBottomActive goes on to the placement. For example,
                    ' FsDriveTemp 0.3 and AhVal 6 give 1.8.
                    fsDriveDynamicSoil.Add_TwoParameterMultiply(TextDecoder.Decode("", 59627), TextDecoder.Decode("", 63515), TextDecoder.Decode("", 58608), TextDecoder.Decode("", 59333), TextDecoder.Decode("", 61386), TextDecoder.Decode("", 63404), Math.Round(DrivePressAtExcavationBottomActive, InputsWall.Style + BinaryResources.GetInt(0)), InputsWall.Grade)

                    ' A slope angle equal to the resource double at index 8 skips the slope
                    ' adjustment.
                    If Not SlopeAngle = BinaryResources.GetDouble(8) Then

                        'Write the message Dynamic Excavation Surface Load = Active Seismic Driving (Schnabel et al. 1982) Stress * (1 + Math.Sin(SlopeAngle))
                        fsDriveDynamicSoil.Add_SimpleText(TextDecoder.Decode("", 58928))
                        ' This repeats the KhFactor expression from the start of the method
                        ' instead of reading KhFactor. Math.Sin takes SlopeAngle in radians.
                        DrivePressAtExcavationBottomActive *= BinaryResources.GetDouble(9) + Math.Sin(SlopeAngle)
                        fsDriveDynamicSoil.Add_TwoParameterMultiply(TextDecoder.Decode("", 59627), TextDecoder.Decode("", 63515), TextDecoder.Decode("", 60603), "", TextDecoder.Decode("", 59627), TextDecoder.Decode("", 63515), Math.Round(DrivePressAtExcavationBottomActive, InputsWall.Style + BinaryResources.GetInt(0)), InputsWall.Grade)

                    End If

                ElseIf TempSoilProp.LIQUEFACTION Then

                    ' Under liquefaction the thickness of the layer above the excavation replaces
                    ' AhVal as the multiplier.
                    fsDriveDynamicSoil.Add_SimpleText(TextDecoder.Decode("", 59987))

                    Dim ELMax As Double
                    ' The excavation side index picks the left or the right ground surface as the
                    ' top of the layer.
                    If ExcavationSideIndx <= BinaryResources.GetInt(1) Then
                        ELMax = TempSoilProp.GetMaxSurfaceELleft()
                    Else
                        ELMax = TempSoilProp.GetMaxSurfaceELright()
                    End If

                    fsDriveDynamicSoil.Add_SimpleEqual(TextDecoder.Decode("", 58381), TextDecoder.Decode("", 63515), Math.Round(ELMax, BinaryResources.GetInt(2)), InputsWall.Panel)
                    fsDriveDynamicSoil.Add_SimpleEqual(TextDecoder.Decode("", 59003), TextDecoder.Decode("", 63404), Math.Round(ExcavationEL, BinaryResources.GetInt(2)), InputsWall.Panel)
                    'Thickness above the excavation level
                    Dim ELDifference As Double = ELMax - ExcavationEL
                    ' For example, ELMax 100 and ExcavationEL 92 give a thickness of 8, and with
                    ' FsDriveTemp 0.25 the active stress is 2.
                    fsDriveDynamicSoil.Add_SimpleEqual(TextDecoder.Decode("", 57942), TextDecoder.Decode("", 59451), Math.Round(ELDifference, BinaryResources.GetInt(2)), InputsWall.Panel)

                    'Write the message Dynamic Excavation Surface Load = Kh* * Liquefied Soil Material Layer Thickness
                    DrivePressAtExcavationBottomActive = FsDriveTemp * ELDifference
                    fsDriveDynamicSoil.Add_TwoParameterMultiply(TextDecoder.Decode("", 59627), TextDecoder.Decode("", 63515), TextDecoder.Decode("", 58608), TextDecoder.Decode("", 59333), TextDecoder.Decode("", 61386), TextDecoder.Decode("", 59451), Math.Round(DrivePressAtExcavationBottomActive, InputsWall.Style + BinaryResources.GetInt(0)), InputsWall.Grade)

                Else

                    'Write the message Dynamic Excavation Surface Load = Kh* * Excavation Level (or Cantilevered Wall Height)
                    DrivePressAtExcavationBottomActive = FsDriveTemp * AhVal
                    fsDriveDynamicSoil.Add_TwoParameterMultiply(TextDecoder.Decode("", 59627), TextDecoder.Decode("", 63515), TextDecoder.Decode("", 58608), TextDecoder.Decode("", 59333), TextDecoder.Decode("", 61386), TextDecoder.Decode("", 63404), Math.Round(DrivePressAtExcavationBottomActive, InputsWall.Style + BinaryResources.GetInt(0)), InputsWall.Grade)

                    ' In this route the stress found above is then scaled by a ratio of integrated
                    ' pressures.
                    fsDriveDynamicSoil.Add_SimpleText(TextDecoder.Decode("", 58145))

                    ' All three integrals cover the span from PressureELstartIndex on the
                    ' excavation side, for load group LoadGroupIndex.
                    Dim IntegratePressureAcvtiveDrive = Integrate_ActivePressures(teData, LoadGroupIndex, BinaryResources.GetInt(1), PressureELstartIndex, ExcavationSideIndx)
                    Dim TotalRankine = IntegrateCalculate_ActiveRankinePressures(teData, LoadGroupIndex, BinaryResources.GetInt(1), PressureELstartIndex, ExcavationSideIndx)
                    Dim mClayPresIndiv As Double = Integrate_mClayPressures(teData, LoadGroupIndex, BinaryResources.GetInt(1), PressureELstartIndex, ExcavationSideIndx, TempSoilProp.mClay)

                    ' The mClay pressure is added to both the numerator and the denominator. For
                    ' example, a drive of 30, a Rankine total of 20 and mClay 10 give 40 / 30 ≈
                    ' 1.33.
                    IntegratePressureAcvtiveDrive += mClayPresIndiv
                    TotalRankine += mClayPresIndiv

                    'Redefine Kh* as the ratio of the Driving Schabel 1982 pressure to the ActiveRankine pressure
                    If TotalRankine > BinaryResources.GetDouble(8) Then
                        ' If TotalRankine is not above the resource double at index 8, KhFactor
                        ' keeps its slope-based value from the start of the method and no division
                        ' takes place.
                        KhFactor = IntegratePressureAcvtiveDrive / TotalRankine
                    End If

                    fsDriveDynamicSoil.Add_FractionSimple(TextDecoder.Decode("", 58608), TextDecoder.Decode("", 63527), "", TextDecoder.Decode("", 60025), TextDecoder.Decode("", 59436), "", "", TextDecoder.Decode("", 60025), TextDecoder.Decode("", 62870), "", "", Math.Round(KhFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61066))

                    '----------------------------------------------------------------------------------------------------------
                    'Write the message Dynamic Excavation Surface Load = Surface Load * Partition Factor (Kh*)
                    DrivePressAtExcavationBottomActive *= KhFactor

                    ' This logs the final product, after DrivePressAtExcavationBottomActive has
                    ' been multiplied by KhFactor.
                    fsDriveDynamicSoil.Add_TwoParameterMultiply(TextDecoder.Decode("", 59627), TextDecoder.Decode("", 63515), TextDecoder.Decode("", 58608), TextDecoder.Decode("", 63527), TextDecoder.Decode("", 59627), TextDecoder.Decode("", 63515), Math.Round(DrivePressAtExcavationBottomActive, InputsWall.Style + BinaryResources.GetInt(0)), InputsWall.Grade)

                End If

            Else

                ' User-entered drive stress route.
                fsDriveDynamicSoil.Add_SimpleText(TextDecoder.Decode("", 60252))

                ' This overwrites FsDriveTemp, so the unit conversion applied earlier has no
                ' effect in this route; Drive_TwoStep_RM1 is used as stored.
                FsDriveTemp = TempSoilProp.Drive_TwoStep_RM1

                fsDriveDynamicSoil.Add_SimpleEqual(TextDecoder.Decode("", 58608), TextDecoder.Decode("", 59333), Math.Round(FsDriveTemp, BinaryResources.GetInt(16)), TextDecoder.Decode("", 59718))
                fsDriveDynamicSoil.Add_SimpleEqual(TextDecoder.Decode("", 61386), TextDecoder.Decode("", 63404), Math.Round(AhVal, BinaryResources.GetInt(2)), InputsWall.Panel)

                '-----------------------------------------------------------------------------------------------------------------------------------
                'Write the message Dynamic Excavation Surface Load = Active Seismic Driving (Schnabel et al. 1982) Stress
                DrivePressAtExcavationBottomActive = FsDriveTemp * AhVal
                ' The stress from whichever route ran is passed as the active excavation-bottom
                ' value to Drive_PlaceTrapezoidalPressures, together with the surface and passive
                ' pressures set from AhVal.
                fsDriveDynamicSoil.Add_TwoParameterMultiply(TextDecoder.Decode("", 59627), TextDecoder.Decode("", 63515), TextDecoder.Decode("", 58608), TextDecoder.Decode("", 59333), TextDecoder.Decode("", 61386), TextDecoder.Decode("", 63404), Math.Round(DrivePressAtExcavationBottomActive, InputsWall.Style + BinaryResources.GetInt(0)), InputsWall.Grade)

            End If

            '-------------------------------------------------------------------------------------------------------
            'NORMAL DRIVE PRESSURE DISTRIBUTION (ACTIVE)
            '-------------------------------------------------------------------------------------------------------
            Drive_PlaceTrapezoidalPressures(LoadGroupIndex, ExcavationSideIndx, teData, PressureELendIndex, PressureELstartIndex, AhVal, SurfverticalPress, DrivePressAtExcavationBottomPassive,
                                                          DrivePressAtExcavationBottomActive)

        End If

    End Sub

End Module
