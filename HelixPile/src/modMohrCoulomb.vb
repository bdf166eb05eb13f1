' Evaluates trial slip surfaces by the method of slices. A surface's points are either copied or
' generated, split at the wall water levels, cut into slices and loaded; a sweep then carries the
' interslice force from one end of the sliding mass to the other. CustomSurface_HorizontalForce
' returns the sweep's value at the far end and writes the end slice's values back through its
' ByRef arguments. All methods share the Slices collection, and the integration helpers read and
' write its Area, Heave, BaseLoad and angle fields. IntergrateAndCalculateNormalReactions must run
' before IntegrateBaseFrictionalResistance, because it is what puts the normal reaction into Area.
' For soil nails, CallSoilNailMobilization first runs the case at full mobilisation;
' DetermineSoilNailMobilizationFactor then lowers the mobilisation on a second SlopeAnalysis
' instance until the factor of safety drops to 1.
Partial Module SlopeStability2
Partial Public Class SlopeAnalysis
    ' The wall water levels go into a slip path as vertices at their own elevation (no shift), so
    ' the slices split there.
    Private Const PF_ShiftedSliced As Double = 0
    ''' <summary>
    ''' Bottom elevation of the analysed mass; CustomSurface_HorizontalForce passes it to Qy_Slice.
    ''' </summary>
    Public BottomElevation As Double
    ''' <summary>
    ''' Vertical coordinate passed to Qy_Slice together with BottomElevation.
    ''' </summary>
    Public CenterY As Double
    Public StatusText As String

    Private _activeSurface As SurfaceLineModule.SurfaceLine

    'this is the base resistance due to the normal reaction only-----------------------------------------------------------------------------------------
    Public Function IntegrateBaseFrictionalResistance(ByRef kmh As Double) As Double
        ' Sums Area times the tangent of each slice's friction angle and scales the total by kmh.
        ' Area is read here as the slice's normal reaction, so the sum is the frictional base
        ' resistance. FrictionAngle is used in radians because Math.Tan takes radians. Example:
        ' Area 100 with 0.5236 rad (30 degrees) gives 100 × 0.577 = 57.7 before scaling.
        Dim ii As Integer, Esum As Double
        Esum = 0
        ' If any slice throws, the loop stops and the sum reached so far is still scaled and
        ' returned.
        Try
            For ii = 0 To Me.Slices.GetUpperBound(0)
                Esum += Me.Slices(ii).Area * Math.Tan(Me.Slices(ii).FrictionAngle)
            Next ii
        Catch ex As Exception
        End Try
        Return Esum * kmh
    End Function

    Public Function IntegrateDrivingForcesInSliceDirection(ByRef kmh As Double) As Double

        ' Sums the downslope pull of the heave and the base load on every slice, then scales the
        ' total by kmh.
        Dim ii As Integer, Esum As Double
        Esum = 0
        Try
            For ii = 0 To Me.Slices.GetUpperBound(0)
                ' Math.Abs on the sine makes slices that slope either way add to the total instead
                ' of cancelling. Example: Heave 10, BaseLoad 40, BaseAngle -0.5 rad gives 50 ×
                ' 0.479 = 23.97.
                Esum += Me.Slices(ii).Heave * Math.Abs(Math.Sin(Me.Slices(ii).BaseAngle)) + Me.Slices(ii).BaseLoad * Math.Abs(Math.Sin(Me.Slices(ii).BaseAngle))
            Next ii

        Catch ex As Exception

        End Try
        Return Esum * kmh
    End Function

    Public Function IntergrateAndCalculateNormalReactions(ByRef kmh As Double) As Double

        ' Works out each slice's normal reaction, stores it in Area, and returns the total scaled
        ' by kmh. The integration methods above rely on Area holding this value.
        Dim ii As Integer, Esum As Double
        Esum = 0
        Try
            For ii = 0 To Me.Slices.GetUpperBound(0)
                ' CalculateQn receives the slice it is called on as its argument.
                Me.Slices(ii).Area = Me.Slices(ii).CalculateQn(Me.Slices(ii))
                ' A negative normal reaction is set to zero, so a slice in tension adds neither to
                ' this total nor to the frictional resistance worked out from Area.
                Me.Slices(ii).Area = Math.Max(Me.Slices(ii).Area, CDbl(0.0#))
                Esum += Me.Slices(ii).Area
            Next ii

        Catch ex As Exception

        End Try

        Return Esum * kmh

    End Function

    Public Sub SideResistancesCalculate(ByRef OutCrackon As Boolean, ByRef GWL As Double, ByRef ZW As Double, ByRef Empty As Boolean)
        ' eg and ef start at zero and are passed to each slice's IntegrateSideResistance.
        Dim eg As Double, ef As Double
        'processing tensioncrack effect
        For ii = 0 To Me.Slices.GetUpperBound(0)
            ' The side resistance each slice computes is stored in its ConfinementDepth field.
            Me.Slices(ii).ConfinementDepth = Me.Slices(ii).IntegrateSideResistance(OutCrackon, GWL, ZW, eg, ef)
        Next ii
    End Sub

    Public Sub CalculateSoilNailPlateMoments(ByRef sSliceProperties As SummaryTableBuilder.DesignSection, ByRef ActiveLayer As Integer)
        Dim ii As Integer
        Dim ActivePlate As Boolean
        If sSliceProperties.SoilNails.Count = 0 Then Exit Sub
        Try
            For ii = 0 To sSliceProperties.SoilNails.Count - 1
                ActivePlate = sSliceProperties.SoilNails(ii).IsActive(ActiveLayer)
            Next ii
        Catch ex As Exception
        End Try


    End Sub


    ''' <summary>
    ''' Finds the nail mobilisation at which the trial surface reaches a factor of safety of 1. It
    ''' lowers the mobilisation from 1 in steps of 0.02 and reruns the full analysis at each step.
    ''' The result never falls below the minimum from Sim, which is a percentage divided by 100.
    ''' </summary>
    Public Function DetermineSoilNailMobilizationFactor(ByRef CurrentSlice As Integer, ByRef sSliceProperties As SummaryTableBuilder.DesignSection, ByRef sGeometry As SoilCodeDefaults.SoilCodeSet, ByRef ActiveLayer As Integer,
                                                        ByRef sSoils As BoringHelpers.Boring, ByRef sWPLs As List(Of EarthPressure.SoilLayer2), ByRef Sim As SlopeSearchSettings, ByRef CompDef As SlipPoint, ByRef AverageAlloweblePullOut As Double,
                                                        ByRef PlateLoss As Integer, ByRef nSlices As Integer, ByRef AcceptErrors() As Double, ByRef NumericErrors() As Double,
                                                        ByRef Hcrack As Boolean, ByRef EffectiveBasalArea As GraphDrawing2.DataPoint, ByRef MobAssignedToSliceBase As GraphDrawing2.DataPoint,
                                                        ByRef SoilNailsPullResistanceFactorSafety As Double, ByRef NailsPullOutFactorOfSafety_ThisRun As Double,
                                                        ByRef GetOutputForSlip As SurfaceLineModule.SurfaceLine,
                                                        ByRef UseSamePullOutForEntireSlidingMass As Boolean, ByRef NearTensionCrackFactor As Double, ByRef DefaultSlopeFailureDirectionDR As Double,
                                                        ByRef HasSoilNails As Boolean,
                                                        ByRef MobSolver As GraphDrawing2.DataPoint, ByRef WriteOutput As Boolean, ByRef ShortTerm As FileUtilities.LogFile, ByRef UseTerzaghiNcFcFq As Boolean, ByRef slsp As CountryLookup.ProjectModel) As Double
        'add no soil nails-------------------------------------------
        Dim NewSlice As SlopeAnalysis

        ' Without soil nails the factor stays 0, so the Return line gives the minimum
        ' mobilisation.
        Dim SoilNailsMobilizedFactor As Double
        SoilNailsMobilizedFactor = CDbl(0.0#)
        If HasSoilNails = True Then
            SoilNailsMobilizedFactor = CDbl(1.0#)
            ' If the surface is already at or below 1 with fully mobilised nails, there is nothing
            ' to search for and the factor stays 1.
            If Not (Me.FactorOfSafety <= CDbl(1.0#)) Then

                Dim ErrorII As Double, yold As Double, xold As Double, Ynew As Double
                Dim Xnew As Double

                ' The trial runs go into NewSlice, which Copy fills from Me, so Me keeps the
                ' FactorOfSafety of the run at full mobilisation.
                NewSlice = New SlopeAnalysis
                NewSlice.Copy(Me, NewSlice)
                ' The first bracket point is (mobilisation 1, this instance's factor of safety).
                yold = Me.FactorOfSafety

                ' Step size of the mobilisation search; at most 50 steps take Xnew from 1 to 0.
                ErrorII = CDbl(0.02)
                xold = CDbl(1.0#)
                Xnew = xold

                Do
                    Xnew -= ErrorII
                    ' Reruns the case with mobilisation Xnew; the new factor of safety is read
                    ' from NewSlice.FactorOfSafety.
                    NewSlice.AnalyzeSlopeStabilityCase(CurrentSlice, sSliceProperties, sGeometry, ActiveLayer, sSoils, sWPLs, Sim, CompDef, AverageAlloweblePullOut,
                                                       PlateLoss, nSlices, AcceptErrors, NumericErrors, Hcrack, EffectiveBasalArea, MobAssignedToSliceBase,
                                                       SoilNailsPullResistanceFactorSafety, NailsPullOutFactorOfSafety_ThisRun, GetOutputForSlip, UseSamePullOutForEntireSlidingMass,
                                                       NearTensionCrackFactor, DefaultSlopeFailureDirectionDR, Xnew, True, MobSolver, WriteOutput, False, ShortTerm, UseTerzaghiNcFcFq, slsp.Walls, slsp)
                    Ynew = NewSlice.FactorOfSafety
                    ' The first step at or below 1 brackets the target between (xold, yold) and
                    ' (Xnew, Ynew).
                    If Ynew <= CDbl(1.0#) Then

                        ' Find_VALinBetweenX is given the target 1 and the last two (factor of
                        ' safety, mobilisation) pairs, and yields the mobilisation at which the
                        ' factor of safety is 1.
                        SoilNailsMobilizedFactor = GeometryHelpers.Find_VALinBetweenX(CDbl(1.0#), Ynew, Xnew, yold, xold)
                        ' Moves the interpolated value toward full mobilisation by the interaction
                        ' factor. Example: 0.7 with a factor of 0.5 gives 0.7 + 0.3 × 0.5 = 0.85.
                        SoilNailsMobilizedFactor += (CDbl(1.0#) - SoilNailsMobilizedFactor) * Sim.SoilNails_MobilizationInteractionFactor
                        Exit Do
                    End If
                    ' This check runs before the minimum check. With a minimum of zero or less,
                    ' the loop ends here and the factor keeps its starting value of 1.
                    If Xnew <= CDbl(0.0#) Then Exit Do
                    ' If the factor of safety stays above 1 down to the minimum, the minimum is
                    ' used. Example: a minimum of 20 gives 0.2, which is reached after about 40
                    ' steps.
                    If Xnew <= Sim.SoilsNails_MinMobilizationFactor / CDbl(100.0#) Then
                        SoilNailsMobilizedFactor = Sim.SoilsNails_MinMobilizationFactor / CDbl(100.0#)
                        Exit Do
                    End If
                    ' The current point becomes the upper bracket for the next step.
                    xold = Xnew
                    yold = Ynew
                Loop
            End If
        End If

        ' Puts a floor on the result at the minimum mobilisation, given as a percentage.
        Return Math.Max(SoilNailsMobilizedFactor, Sim.SoilsNails_MinMobilizationFactor / CDbl(100))
    End Function

    ''' <summary>
    ''' Runs the case on the trial surface with the soil nails fully mobilised. With soil nails it
    ''' then finds the mobilisation factor at which the surface stands at a factor of safety of 1
    ''' (DetermineSoilNailMobilizationFactor, which starts from this run's FactorOfSafety) and runs
    ''' the case again with that factor, so FactorOfSafety is the one of the mobilised nails.
    ''' </summary>
    Public Sub CallSoilNailMobilization(ByRef stageIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef side As Integer,
                                        ByRef boringData As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef searchSettings As SlopeSearchSettings, ByRef slip As SlipPoint, ByRef slipRadius As Double,
                                        ByRef sliceCount As Integer, ByRef caseIndex As Integer, ByRef groundX() As Double, ByRef groundY() As Double,
                                        ByRef useSupports As Boolean, ByRef leftPoint As GraphDrawing2.DataPoint, ByRef rightPoint As GraphDrawing2.DataPoint,
                                        ByRef leftSideForce As Double, ByRef biasValue As Double,
                                        ByRef surface As SurfaceLineModule.SurfaceLine,
                                        ByRef detailed As Boolean, ByRef loadX As Double, ByRef loadZ As Double,
                                        ByRef hasSoilNails As Boolean,
                                        ByRef extraPoint As GraphDrawing2.DataPoint, ByRef writeOutput As Boolean, ByRef log As FileUtilities.LogFile, ByRef writeLog As Boolean, ByRef project As CountryLookup.ProjectModel)
        ' The first run uses full mobilisation (1) and sets the FactorOfSafety that the search
        ' starts from.
        Dim factor As Double = CDbl(1.0#)
        AnalyzeSlopeStabilityCase(stageIndex, section, codeSet, side, boringData, soilLayers, searchSettings, slip, slipRadius, sliceCount, caseIndex, groundX, groundY, useSupports, leftPoint, rightPoint,
                                  leftSideForce, biasValue, surface, detailed, loadX, loadZ, factor, hasSoilNails, extraPoint, writeOutput, False, log, writeLog, project.Walls, project)
        If hasSoilNails Then
            factor = DetermineSoilNailMobilizationFactor(stageIndex, section, codeSet, side, boringData, soilLayers, searchSettings, slip, slipRadius, sliceCount, caseIndex, groundX, groundY, useSupports, leftPoint, rightPoint,
                                                         leftSideForce, biasValue, surface, detailed, loadX, loadZ, hasSoilNails, extraPoint, writeOutput, log, writeLog, project)
            ' The second run replaces the full-mobilisation result with the one at the solved
            ' factor.
            AnalyzeSlopeStabilityCase(stageIndex, section, codeSet, side, boringData, soilLayers, searchSettings, slip, slipRadius, sliceCount, caseIndex, groundX, groundY, useSupports, leftPoint, rightPoint,
                                      leftSideForce, biasValue, surface, detailed, loadX, loadZ, factor, True, extraPoint, writeOutput, False, log, writeLog, project.Walls, project)
        End If
    End Sub

    ''' <summary>
    ''' Builds the slices for one trial surface, applies loads and nail forces, and sweeps the
    ''' interslice forces from one end to the other. It returns the end value of the sweep. Through
    ''' ByRef, Xnew receives the end slice's interslice force, and ErrorDecreaseFS and YF receive
    ''' values from the end slice. Whether the sweep runs left to right or right to left depends on
    ''' DoNotWriteReportOrSlices; ActiveSide chooses the active or the passive force balance.
    ''' </summary>
    Public Function CustomSurface_HorizontalForce(ByRef DoNotWriteReportOrSlices As Boolean, ByRef ActiveSide As Boolean, ByVal FSslice As Double, ByVal CurrentSlice As Integer,
                                             ByRef sSliceProperties As SummaryTableBuilder.DesignSection, ByRef sGeometry As SoilCodeDefaults.SoilCodeSet, ByRef sSoils As BoringHelpers.Boring, ByRef sWPLs As List(Of EarthPressure.SoilLayer2),
                                             ByRef Sim As SlopeSearchSettings, ByRef CompDef As SlipPoint, ByRef FstartMob As Double, ByRef nSlices As Integer, ByRef Mvalue As Integer,
                                             ByRef AcceptErrors() As Double, ByRef NumericErrors() As Double,
                                             ByRef Hcrack As Boolean, ByRef GetOutputForSlip As SurfaceLineModule.SurfaceLine,
                                             ByRef UseSamePullOutForEntireSlidingMass As Boolean, ByRef NearTensionCrackFactor As Double,
                                             ByRef DefaultSlopeFailureDirectionDR As Double,
                                             ByRef HasPrestressLoad As Boolean, ByRef DoNotCalculateEarthquakeStability As Boolean, ByRef Empty As Boolean,
                                             ByRef Xnew As Double, ByRef ErrorDecreaseFS As Double, ByRef YF As Double,
                                             ByRef WriteOutput As Boolean, ByRef CustomWedge As Boolean, ByRef Use3D As Boolean,
                                             ByRef ActiveOff As Double, ByRef OutCrackon As Boolean, ByRef GWL As Double, ByRef ZW As Double,
                                             ByRef HasSoilNails As Boolean, ByRef slsp As CountryLookup.ProjectModel) As Double
        Dim NewGeometry As SoilCodeDefaults.SoilCodeSet

        Dim ncYnew As Double, FoundResistance As Boolean
        Dim mBase As Integer

        Dim XPointsCustom() As Double, YPointsCustom() As Double, iMaxPoint As Integer, II As Integer

        ' A one-case code set filled with the case that ReturnSlopeCodeCase returns; it is later
        ' passed to Qy_Slice.
        NewGeometry = New SoilCodeDefaults.SoilCodeSet(0)
        mBase = 1
        NewGeometry.Cases(0) = ReturnSlopeCodeCase(CurrentSlice, sGeometry, Mvalue, sSliceProperties, Sim, FoundResistance)

        Dim IRA As Boolean
        Dim isoker As Boolean, Zlg As Double
        Dim LeftWallIDG As Integer

        ' Without a custom wedge, the given surface points are used as they are. With a custom
        ' wedge, the surface is generated and then adjusted for the tension crack, the surface
        ' points and the soil zones before the water levels are added.
        If CustomWedge = False Then
            iMaxPoint = GetOutputForSlip.Points.GetUpperBound(0)
            ReDim XPointsCustom(0 To iMaxPoint)
            ReDim YPointsCustom(0 To iMaxPoint)
            For II = 0 To iMaxPoint
                XPointsCustom(II) = GetOutputForSlip.Points(II).X
                YPointsCustom(II) = GetOutputForSlip.Points(II).Y
            Next II
            ' Water-level vertices are added only when the stage has no water line. They go in at
            ' the first wall's Z and, if it differs, at its PrimaryValue.
            If sSliceProperties.Walls(0).Stages(CurrentSlice).WaterData.UseWaterLine = False Then
                Zlg = sSliceProperties.Walls(0).Stages(CurrentSlice).WaterData.Z + PF_ShiftedSliced
                GeometryHelpers.Path_Insert_Xintersect(YPointsCustom, XPointsCustom, Zlg)

                If sSliceProperties.Walls(0).Stages(CurrentSlice).WaterData.PrimaryValue <> sSliceProperties.Walls(0).Stages(CurrentSlice).WaterData.Z Then
                    Zlg = sSliceProperties.Walls(0).Stages(CurrentSlice).WaterData.PrimaryValue + PF_ShiftedSliced
                    GeometryHelpers.Path_Insert_Xintersect(YPointsCustom, XPointsCustom, Zlg)
                End If

                ' Walls must have entries 0 through GetNumberOfWalls() for this loop. Each wall
                ' adds a level only when it differs from the levels of the wall before it, so the
                ' same elevation is not inserted twice.
                If sSliceProperties.UseRightWall = True Then
                    For LeftWallIDG = 1 To sSliceProperties.GetNumberOfWalls()
                        If sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.Z <> sSliceProperties.Walls(LeftWallIDG - 1).Stages(CurrentSlice).WaterData.Z And sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.Z <> sSliceProperties.Walls(LeftWallIDG - 1).Stages(CurrentSlice).WaterData.PrimaryValue Then
                            Zlg = sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.Z + PF_ShiftedSliced
                            GeometryHelpers.Path_Insert_Xintersect(YPointsCustom, XPointsCustom, Zlg)
                        End If
                        If sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.Z <> sSliceProperties.Walls(1).Stages(CurrentSlice).WaterData.PrimaryValue Then
                            If sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.PrimaryValue <> sSliceProperties.Walls(LeftWallIDG - 1).Stages(CurrentSlice).WaterData.Z And sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.PrimaryValue <> sSliceProperties.Walls(LeftWallIDG - 1).Stages(CurrentSlice).WaterData.PrimaryValue Then
                                Zlg = sSliceProperties.Walls(LeftWallIDG - 1).Stages(CurrentSlice).WaterData.Z + PF_ShiftedSliced
                                GeometryHelpers.Path_Insert_Xintersect(YPointsCustom, XPointsCustom, Zlg)
                            End If
                        End If
                    Next LeftWallIDG
                End If
            End If
        Else

            ' The generated surface fills XPointsCustom and YPointsCustom in the direction given
            ' by DR_Side.
            GenerateCustomSurface(CurrentSlice, XPointsCustom, YPointsCustom, AcceptErrors, NumericErrors, Sim, sSliceProperties, GetOutputForSlip, Me.DR_Side)

            TensionCrack_AdjustSurface(XPointsCustom, YPointsCustom, sSliceProperties, sGeometry, sSoils, CurrentSlice, sWPLs, Sim, Me.DR_Side, Hcrack, UseSamePullOutForEntireSlidingMass, slsp)

            ' Xpp has one entry for each generated point and is shared by the two point-insertion
            ' calls that follow.
            Dim Xpp(0 To XPointsCustom.GetUpperBound(0)) As Double

            InsertSurface_Points(XPointsCustom, YPointsCustom, Xpp, Sim, CDbl(0.0#), CDbl(0.0#), FstartMob, Me.DR_Side, sSliceProperties, False, False, False, CDbl(0.0#), CDbl(0.0#), CurrentSlice)
            InsertPointsForSoilZonesCustomLinesEtc(XPointsCustom, YPointsCustom, Xpp, sSliceProperties, CurrentSlice, Hcrack, sSoils)

            ' The water-level vertices go in after the zone points, so the slices split at each
            ' level on the final path.
            If sSliceProperties.Walls(0).Stages(CurrentSlice).WaterData.UseWaterLine = False Then
                Zlg = sSliceProperties.Walls(0).Stages(CurrentSlice).WaterData.Z + PF_ShiftedSliced
                GeometryHelpers.Path_Insert_Xintersect(YPointsCustom, XPointsCustom, Zlg)

                If sSliceProperties.Walls(0).Stages(CurrentSlice).WaterData.PrimaryValue <> sSliceProperties.Walls(0).Stages(CurrentSlice).WaterData.Z Then
                    Zlg = sSliceProperties.Walls(0).Stages(CurrentSlice).WaterData.PrimaryValue + PF_ShiftedSliced
                    GeometryHelpers.Path_Insert_Xintersect(YPointsCustom, XPointsCustom, Zlg)
                End If

                ' This uses the same rule as the non-custom branch: each wall's level goes in only
                ' when it differs from the levels of the wall before it.
                If sSliceProperties.UseRightWall = True Then
                    For LeftWallIDG = 1 To sSliceProperties.GetNumberOfWalls()
                        If sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.Z <> sSliceProperties.Walls(LeftWallIDG - 1).Stages(CurrentSlice).WaterData.Z And sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.Z <> sSliceProperties.Walls(LeftWallIDG - 1).Stages(CurrentSlice).WaterData.PrimaryValue Then
                            Zlg = sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.Z + PF_ShiftedSliced
                            GeometryHelpers.Path_Insert_Xintersect(YPointsCustom, XPointsCustom, Zlg)
                        End If
                        If sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.Z <> sSliceProperties.Walls(1).Stages(CurrentSlice).WaterData.PrimaryValue Then
                            If sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.PrimaryValue <> sSliceProperties.Walls(LeftWallIDG - 1).Stages(CurrentSlice).WaterData.Z And sSliceProperties.Walls(LeftWallIDG).Stages(CurrentSlice).WaterData.PrimaryValue <> sSliceProperties.Walls(LeftWallIDG - 1).Stages(CurrentSlice).WaterData.PrimaryValue Then
                                Zlg = sSliceProperties.Walls(LeftWallIDG - 1).Stages(CurrentSlice).WaterData.Z + PF_ShiftedSliced
                                GeometryHelpers.Path_Insert_Xintersect(YPointsCustom, XPointsCustom, Zlg)
                            End If
                        End If
                    Next LeftWallIDG
                End If
            End If

        End If

        ' Radius takes FstartMob, which is the same value passed to InsertSurface_Points and
        ' SetSlicesFromPoints.
        Radius = FstartMob

        ' An unset direction of 0 is treated as -1, so the calls below that take DR_Side get a
        ' non-zero direction.
        If Me.DR_Side = 0 Then Me.DR_Side = -1

        Dim CustomUnit As Double

        CustomUnit = CDbl(1.0#)
        ' CustomUnit is 1 for unit systems 0 and 1 and 0.1 for any higher system; it goes to
        ' SetSlicesFromPoints.
        If slsp.GeneralInfo.UnitSystem > 1 Then CustomUnit = CDbl(0.1)

        ' Rebuilds Me.Slices from the final path, so every loop below works on these new slices.
        SetSlicesFromPoints(CurrentSlice, Me.DR_Side, sSliceProperties, sSoils, sWPLs, Sim, CompDef, FstartMob, sGeometry, WriteOutput,
                            AcceptErrors, NumericErrors, Hcrack, GetOutputForSlip, UseSamePullOutForEntireSlidingMass, Use3D, CustomUnit, True,
                            XPointsCustom, YPointsCustom, HasPrestressLoad, slsp, False)


        ' On the passive side with a prestress load, each slice's Bearing is multiplied by 3.
        If ActiveSide = False Then
            If HasPrestressLoad = True Then
                For Each sliceItem In Me.Slices
                    sliceItem.Bearing *= CDbl(3.0)
                Next

            End If
        End If

        ' In 3D, each slice's side resistance is stored before the force sums are formed.
        If Use3D = True Then
            SideResistancesCalculate(OutCrackon, GWL, ZW, False)
        End If


        If ActiveSide = False Then
            PassiveSlices_SetAngles()
        Else
            ActiveSlices_SetAngles()
        End If

        If DoNotCalculateEarthquakeStability = True Then

            ' Qy_Slice is called only when DoNotCalculateEarthquakeStability is True. It runs at a
            ' factor of 1 with the one-case code set built above.
            Qy_Slice(CurrentSlice, Me.BottomElevation, Me.CenterY, Me, Sim, sSliceProperties, NewGeometry, Me.DR_Side, 0, False, CDbl(1.0#),
                     FoundResistance, CompDef, slsp)

            Dim DRsum As Double
            DRsum = CDbl(0.0#)
            For II = 0 To Me.Slices.GetUpperBound(0)
                DRsum += Me.Slices(II).BottomWaterForce + Me.Slices(II).LoadFactor
            Next II
        End If


        iMaxPoint = Me.Slices.GetUpperBound(0)

        ' IRA stays False when the section has no nails, whatever HasSoilNails says.
        If sSliceProperties.SoilNails.Count <> 0 Then
            IRA = HasSoilNails
        End If

        If IRA = True Then
            ' Nail forces are added to the sliding mass at full mobilisation (1) before the slice
            ' force sums are formed; the sums include supports.
            SoilNail_AddForcesToSlidingMass(Me, sSliceProperties, CurrentSlice, sGeometry, sWPLs, sSoils, Sim, CDbl(1.0#), isoker,
                                            ActiveSide, slsp)
            For II = 0 To iMaxPoint
                Me.Slices(II).SetSumFy()
                Me.Slices(II).SetSumFx()
            Next II
        Else
            ' Without nails, the horizontal sum is the variant that leaves out supports.
            For II = 0 To iMaxPoint
                Me.Slices(II).SetSumFy()
                Me.Slices(II).SetSumFxNoSupports()
            Next II
        End If


        mBase = ReturnMbase(DoNotWriteReportOrSlices, ActiveSide)

        ' FSslice gets a sign from the side and the sweep direction: passive gives +|FSslice| when
        ' DoNotWriteReportOrSlices is True and -|FSslice| when it is False; active gives the
        ' reverse. SetIntersliceFunctionsOneAngle then negates it in exactly the cases where it
        ' was made negative here, so every slice ends up with +|FSslice|. Example: -0.3 becomes
        ' 0.3 on every slice.
        If ActiveSide = False Then
            If DoNotWriteReportOrSlices = True Then
                FSslice = Math.Abs(FSslice)
            Else
                FSslice = -Math.Abs(FSslice)
            End If
        Else
            If DoNotWriteReportOrSlices = True Then
                FSslice = -Math.Abs(FSslice)
            Else
                FSslice = Math.Abs(FSslice)
            End If
        End If

        If ActiveSide = True Then
            ActiveSlices_SetAngles()
        Else
            PassiveSlices_SetAngles()
        End If

        ' Design standard 0 is passed, which is the one case that writes the interslice
        ' coefficients.
        SetIntersliceFunctions(0, ActiveSide, DoNotWriteReportOrSlices, FSslice)

        ' FfsMin is fixed at 1. Xnew is passed as FfsMax and receives the end slice's interslice
        ' force.
        If Use3D = True Then
            If ActiveSide = True Then
                ncYnew = IterateSlicesX3D(DoNotWriteReportOrSlices, mBase, CDbl(1.0#), Xnew, ActiveOff)
            Else
                ncYnew = IterateSlicesXpassive3D(DoNotWriteReportOrSlices, mBase, CDbl(1.0#), Xnew, ActiveOff)
            End If
        Else
            If ActiveSide = True Then
                ' The active 2D sweep is called with EquallDistRightsideMinMax True, so the values
                ' carried between slices are clipped at zero.
                ncYnew = IterateSlicesX(DoNotWriteReportOrSlices, mBase, CDbl(1.0#), Xnew, True)
            Else
                ncYnew = IterateSlicesXpassive(DoNotWriteReportOrSlices, mBase, CDbl(1.0#), Xnew)
            End If
        End If

        ' The right-to-left sweep ends at slice 0 and the left-to-right sweep ends at the last
        ' slice, so the outputs are read from the slice where the sweep finished.
        If DoNotWriteReportOrSlices = True Then
            ErrorDecreaseFS = Me.Slices(0).ForwardIncrement
            YF = Me.Slices(0).CentroidLeftX
        Else
            ErrorDecreaseFS = Me.Slices(iMaxPoint).Kappa
            YF = Me.Slices(iMaxPoint).CentroidRightX
        End If

        Return ncYnew

    End Function

    ''' <summary>
    ''' Works out the cosine and sine of the base angle on every slice; the force balance needs
    ''' these.
    ''' </summary>
    Public Sub ActiveSlices_SetAngles()
        Dim ii As Integer, jjlimit As Integer
        jjlimit = Me.Slices.GetUpperBound(0)
        For ii = 0 To jjlimit

            Me.Slices(ii).SetCosAnSinAn()
        Next ii
    End Sub

    ''' <summary>
    ''' Does the same per-slice angle set-up as ActiveSlices_SetAngles and is used on the passive
    ''' side.
    ''' </summary>
    Public Sub PassiveSlices_SetAngles()
        Dim ii As Integer, jjlimit As Integer
        jjlimit = Me.Slices.GetUpperBound(0)
        For ii = 0 To jjlimit

            Me.Slices(ii).SetCosAnSinAn()
        Next ii

    End Sub

    ''' <summary>
    ''' Carries the interslice forces through the slices. When DoNotWriteReportOrSlices is False, it
    ''' starts at slice 0 and goes right: each slice's BottomShift and LeftLoad become the next
    ''' slice's ExtraLoadX and InterSliceForceLeft. When True, it starts at the last slice and goes
    ''' left in the reverse way. It returns the end slice's shift and writes the end slice's load to
    ''' FfsMax.
    ''' </summary>
    Public Function IterateSlicesX(ByRef DoNotWriteReportOrSlices As Boolean, ByRef Mbase As Integer, ByRef FfsMin As Double, ByRef FfsMax As Double, ByVal EquallDistRightsideMinMax As Boolean) As Double
        Dim ValReturn As Double, ncYnew As Double, i As Integer, ii As Integer, m As Integer
        i = Me.Slices.GetUpperBound(0)
        ' With EquallDistRightsideMinMax set, the shift passed to the neighbouring slice is
        ' clipped at zero. Example: a BottomShift of -5 is passed on as 0.
        If EquallDistRightsideMinMax Then
            If DoNotWriteReportOrSlices = False Then
                ' The first slice is balanced with nothing coming in from its neighbour beyond
                ' what it already holds. The last argument tells the slice which way the sweep is
                ' going.
                Me.Slices(0).SetSliceForceBalance(Mbase, FfsMin, False)
                For ii = 1 To i
                    m = ii - 1
                    Me.Slices(ii).ExtraLoadX = Math.Max(Me.Slices(m).BottomShift, CDbl(0.0#))
                    Me.Slices(ii).InterSliceForceLeft = Me.Slices(m).LeftLoad
                    Me.Slices(ii).SetSliceForceBalance(Mbase, FfsMin, False)
                Next ii
                ' The leftover shift at the last slice is the result; it is zero when the forces
                ' close at the far end.
                ncYnew = Me.Slices(i).BottomShift
                FfsMax = Me.Slices(i).LeftLoad
            Else
                ' The right-to-left sweep works back from the last slice and writes into the
                ' fields that the left-to-right sweep reads.
                Me.Slices(i).SetSliceForceBalance(Mbase, FfsMin, True)
                For ii = i - 1 To 0 Step -1
                    m = ii + 1
                    Me.Slices(ii).BottomShift = Math.Max(Me.Slices(m).ExtraLoadX, CDbl(0.0#))
                    Me.Slices(ii).LeftLoad = Me.Slices(m).InterSliceForceLeft
                    Me.Slices(ii).SetSliceForceBalance(Mbase, FfsMin, True)
                Next ii
                ncYnew = Me.Slices(0).ExtraLoadX
                FfsMax = Me.Slices(0).InterSliceForceLeft
            End If
        Else
            If DoNotWriteReportOrSlices = False Then
                Me.Slices(0).SetSliceForceBalance(Mbase, FfsMin, False)
                For ii = 1 To i
                    m = ii - 1
                    Me.Slices(ii).ExtraLoadX = Me.Slices(m).BottomShift
                    Me.Slices(ii).InterSliceForceLeft = Me.Slices(m).LeftLoad
                    Me.Slices(ii).SetSliceForceBalance(Mbase, FfsMin, False)
                Next ii
                ncYnew = Me.Slices(i).BottomShift
                FfsMax = Me.Slices(i).LeftLoad
            Else
                Me.Slices(i).SetSliceForceBalance(Mbase, FfsMin, True)
                For ii = i - 1 To 0 Step -1
                    m = ii + 1
                    Me.Slices(ii).BottomShift = Me.Slices(m).ExtraLoadX
                    Me.Slices(ii).LeftLoad = Me.Slices(m).InterSliceForceLeft
                    Me.Slices(ii).SetSliceForceBalance(Mbase, FfsMin, True)
                Next ii
                ncYnew = Me.Slices(0).ExtraLoadX
                FfsMax = Me.Slices(0).InterSliceForceLeft
            End If
        End If

        ValReturn = ncYnew
        Return ValReturn
    End Function
    ''' <summary>
    ''' Does the same left or right sweep as IterateSlicesX, without the zero clipping, using the
    ''' passive force balance on each slice.
    ''' </summary>
    Public Function IterateSlicesXpassive(ByRef DoNotWriteReportOrSlices As Boolean, ByRef Mbase As Integer, ByRef FfsMin As Double, ByRef FfsMax As Double) As Double
        Dim ValReturn As Double, ncYnew As Double, i As Integer, ii As Integer, m As Integer
        i = Me.Slices.GetUpperBound(0)
        If DoNotWriteReportOrSlices = False Then
            Me.Slices(0).SetSliceForceBalancePassive(Mbase, FfsMin, False)
            For ii = 1 To i
                m = ii - 1
                Me.Slices(ii).ExtraLoadX = Me.Slices(m).BottomShift
                Me.Slices(ii).InterSliceForceLeft = Me.Slices(m).LeftLoad
                Me.Slices(ii).SetSliceForceBalancePassive(Mbase, FfsMin, False)
            Next ii
            ncYnew = Me.Slices(i).BottomShift
            FfsMax = Me.Slices(i).LeftLoad

        Else
            Me.Slices(i).SetSliceForceBalancePassive(Mbase, FfsMin, True)
            For ii = i - 1 To 0 Step -1
                m = ii + 1
                Me.Slices(ii).BottomShift = Me.Slices(m).ExtraLoadX
                Me.Slices(ii).LeftLoad = Me.Slices(m).InterSliceForceLeft
                Me.Slices(ii).SetSliceForceBalancePassive(Mbase, FfsMin, True)
            Next ii
            ncYnew = Me.Slices(0).ExtraLoadX
            FfsMax = Me.Slices(0).InterSliceForceLeft
        End If

        ValReturn = ncYnew
        Return ValReturn
    End Function
    ''' <summary>
    ''' Does the same sweep as IterateSlicesX, without the zero clipping, using the 3D force
    ''' balance; ActiveOff goes to each slice.
    ''' </summary>
    Public Function IterateSlicesX3D(ByRef DoNotWriteReportOrSlices As Boolean, ByRef Mbase As Integer, ByRef FfsMin As Double, ByRef FfsMax As Double, ByRef ActiveOff As Double) As Double
        Dim ValReturn As Double, ncYnew As Double, i As Integer, ii As Integer, m As Integer
        i = Me.Slices.GetUpperBound(0)
        If DoNotWriteReportOrSlices = False Then
            Me.Slices(0).SetSliceForceBalance3D(Mbase, FfsMin, False, ActiveOff)
            For ii = 1 To i
                m = ii - 1
                Me.Slices(ii).ExtraLoadX = Me.Slices(m).BottomShift
                Me.Slices(ii).InterSliceForceLeft = Me.Slices(m).LeftLoad
                Me.Slices(ii).SetSliceForceBalance3D(Mbase, FfsMin, False, ActiveOff)
            Next ii
            ncYnew = Me.Slices(i).BottomShift
            FfsMax = Me.Slices(i).LeftLoad

        Else
            Me.Slices(i).SetSliceForceBalance3D(Mbase, FfsMin, True, ActiveOff)
            For ii = i - 1 To 0 Step -1
                m = ii + 1
                Me.Slices(ii).BottomShift = Me.Slices(m).ExtraLoadX
                Me.Slices(ii).LeftLoad = Me.Slices(m).InterSliceForceLeft
                Me.Slices(ii).SetSliceForceBalance3D(Mbase, FfsMin, True, ActiveOff)
            Next ii
            ncYnew = Me.Slices(0).ExtraLoadX
            FfsMax = Me.Slices(0).InterSliceForceLeft
        End If
        ValReturn = ncYnew
        Return ValReturn
    End Function
    ''' <summary>
    ''' Does the same sweep, without clipping, using the passive 3D force balance; ActiveOff goes to
    ''' each slice.
    ''' </summary>
    Public Function IterateSlicesXpassive3D(ByRef DoNotWriteReportOrSlices As Boolean, ByRef Mbase As Integer, ByRef FfsMin As Double, ByRef FfsMax As Double, ByRef ActiveOff As Double) As Double
        Dim ValReturn As Double, ncYnew As Double, i As Integer, ii As Integer, m As Integer
        i = Me.Slices.GetUpperBound(0)
        If DoNotWriteReportOrSlices = False Then
            Me.Slices(0).SetSliceForceBalancePassive3D(Mbase, FfsMin, False, ActiveOff)

            For ii = 1 To i
                m = ii - 1
                Me.Slices(ii).ExtraLoadX = Me.Slices(m).BottomShift
                Me.Slices(ii).InterSliceForceLeft = Me.Slices(m).LeftLoad
                Me.Slices(ii).SetSliceForceBalancePassive3D(Mbase, FfsMin, False, ActiveOff)
            Next ii
            ncYnew = Me.Slices(i).BottomShift
            FfsMax = Me.Slices(i).LeftLoad

        Else
            Me.Slices(i).SetSliceForceBalancePassive3D(Mbase, FfsMin, True, ActiveOff)
            For ii = i - 1 To 0 Step -1
                m = ii + 1
                Me.Slices(ii).BottomShift = Me.Slices(m).ExtraLoadX
                Me.Slices(ii).LeftLoad = Me.Slices(m).InterSliceForceLeft
                Me.Slices(ii).SetSliceForceBalancePassive3D(Mbase, FfsMin, True, ActiveOff)
            Next ii
            ncYnew = Me.Slices(0).ExtraLoadX
            FfsMax = Me.Slices(0).InterSliceForceLeft
        End If
        ValReturn = ncYnew
        Return ValReturn
    End Function

    ''' <summary>
    ''' Gives a sign of ±1. When DoNotWriteReportOrSlices is True, it gives -1 for ActiveSide False
    ''' and 1 for True; when it is False, the signs are the other way round.
    ''' </summary>
    Public Function ReturnMbase(ByRef ActiveSide As Boolean, ByRef DoNotWriteReportOrSlices As Boolean) As Integer
        Dim xx As Integer
        If DoNotWriteReportOrSlices = True Then
            If ActiveSide = False Then
                xx = -1
            Else
                xx = 1
            End If
        Else
            If ActiveSide = False Then
                xx = 1
            Else
                xx = -1
            End If
        End If

        Return xx
    End Function

    ''' <summary>
    ''' Only design standard 0 sets coefficients. Any other value leaves the slices' CoefficientLeft
    ''' and Bulge as they were.
    ''' </summary>
    Public Sub SetIntersliceFunctions(ByRef DesignStandard As Integer, ByRef ActiveSide As Boolean, ByRef DoNotWriteReportOrSlices As Boolean, ByRef FSslice As Double)

        Select Case DesignStandard
            Case 0
                SetIntersliceFunctionsOneAngle(FSslice, DoNotWriteReportOrSlices, ActiveSide)
            Case Else
        End Select  'DesignStandard

    End Sub

    ''' <summary>
    ''' Gives the input a sign from the sweep direction and the side, then writes that value to
    ''' every slice. When called from CustomSurface_HorizontalForce, this undoes the sign set there,
    ''' so the stored value is the absolute value.
    ''' </summary>
    Public Sub SetIntersliceFunctionsOneAngle(ByRef datanInput As Double, ByRef DoNotWriteReportOrSlices As Boolean, ByRef ActiveSide As Boolean)
        Dim datan As Double, ii As Integer, jjlimit As Integer
        If DoNotWriteReportOrSlices = False Then
            If ActiveSide = False Then
                datan = -datanInput
            Else
                datan = datanInput
            End If
        Else
            If ActiveSide = False Then
                datan = datanInput
            Else
                datan = -datanInput
            End If
        End If

        jjlimit = Me.Slices.GetUpperBound(0)

        For ii = 0 To jjlimit  'Set itheta for a slice
            ' CoefficientLeft and Bulge get the same value, so one interslice angle applies to the
            ' whole mass.
            Me.Slices(ii).CoefficientLeft = datan
            Me.Slices(ii).Bulge = datan
        Next ii
    End Sub

End Class
End Module
