' Works out, stage by stage, which side of a wall is driving, and integrates node-based quantities
' along the wall's elevations to get side forces, one moment and one average. The integrating
' functions all take their range from the same steps. They clamp the start and end node indices to
' the upper bound of ActiveSpringsA, optionally extend the end to that bound, and optionally
' replace it with the node found for a given elevation. They then pick one of two data sets by
' whether iAtT1D2 is positive. CalcEquivalentK turns a force into a ratio with a floor.
' SlaveElementsExist scans walls, supports and anchors of a section for an active slave element.
Partial Module SlopeStability
    ''' <summary>
    ''' Fills five per-stage arrays that the caller passes ByRef: the resolved driving side, the
    ''' angles for side 2 (alpha) and side 1 (beta), and the two Boolean results returned by the
    ''' angle routine. cWBarStages must have at least as many entries as cHBarStages, since both are
    ''' indexed with the same stage number.
    ''' </summary>
    Function PARATIE_DetermineDrivingSidesAndSurfaceAnglesStage(ByRef cHBarStages As List(Of StageListHelpers.StageSettings),
                                                          ByRef cWBarStages As List(Of StageListHelpers.StageSettings),
                                                          ByRef TotalH As WallAnalysis.WallSolver,
                                                          ByRef TotalW As FlowBoundaryHelpers.FlowSettings,
                                                          ByRef wall As SummaryTableBuilder.DesignSection,
                                                          ByRef Exc As List(Of EarthPressure.SoilLayer2),
                                                          ByRef structureSettings As BoringHelpers.Boring,
                                                          ByRef ProjectSettings As ProjectInfoHelper.ProjectInfo2,
                                                          ByRef EmbededSettings As SoilCodeDefaults.SoilCodeSet,
                                                          ByRef DrivingSideIs2 As Boolean(),
                                                          ByRef alpha As Double(),
                                                          ByRef DrivingSideIs1 As Boolean(),
                                                          ByRef beta As Double(),
                                                          ByRef DrivingSide As Integer(),
                                                          ByRef i As Integer,
                                                          ByRef IDIsDefined As Boolean,
                                                          ByRef analysisTypeID As Integer,
                                                          ByRef AllSettings As CountryLookup.ProjectModel)


        Dim iFirstStage, iEndWall, jStage As Integer

        ' The stage count comes from cHBarStages alone. With zero stages iEndWall is -1, the
        ' ReDims give empty arrays, and every loop below is skipped.
        iEndWall = cHBarStages.Count - 1

        ' ReDim gives the caller's ByRef arrays new storage with one slot per stage, so any values
        ' passed in are discarded.
        ReDim DrivingSideIs2(iEndWall)
        ReDim DrivingSideIs1(iEndWall)
        ReDim alpha(iEndWall)
        ReDim beta(iEndWall)
        ReDim DrivingSide(iEndWall)

        ' First pass: asks SoilSpringSetup.DrivingSide for a raw side code for each stage; a
        ' result of 0 is treated below as undecided.
        For iFirstStage = 0 To iEndWall

            DrivingSideIs1(iFirstStage) = False
            DrivingSideIs2(iFirstStage) = False

            DrivingSide(iFirstStage) = SoilSpringSetup.DrivingSide(iFirstStage,
                                                        TotalH,
                                                        cHBarStages(iFirstStage),
                                                        cWBarStages(iFirstStage),
                                                        cHBarStages(iFirstStage).WaterData,
                                                        structureSettings,
                                                        ProjectSettings.UnitSystem,
                                                        Exc, EmbededSettings, wall, i, IDIsDefined, wall.Walls(i).MyWall, AllSettings)


        Next


        ' Second pass fills an undecided stage from the nearest later stage that is decided; for
        ' example [0, 0, 1, -1] becomes [1, 1, 1, -1]. The last stage has nothing after it and is
        ' left as is.
        For iFirstStage = 0 To iEndWall - 1

            If DrivingSide(iFirstStage) = 0 Then

                For jStage = iFirstStage + 1 To iEndWall

                    If DrivingSide(jStage) <> 0 Then

                        DrivingSide(iFirstStage) = DrivingSide(jStage)

                        Exit For

                    End If
                Next

            End If

        Next

        ' Third pass gives every stage still at 0 the value analysisTypeID; for example [1, 0, 0]
        ' with analysisTypeID = -1 becomes [1, -1, -1]. If analysisTypeID is itself 0, those
        ' stages stay 0 and the next loop handles them as side 2.
        For iFirstStage = 0 To iEndWall
            If DrivingSide(iFirstStage) = 0 Then

                DrivingSide(iFirstStage) = analysisTypeID

            End If
        Next

        ' Fourth pass gets both surface angles for each stage. The Boolean passed is True for
        ' exactly one of the two calls, and the resolved driving side chooses which one.
        For iFirstStage = 0 To iEndWall

            ' These locals have no initializer. In VB a Dim inside a loop keeps its value from the
            ' previous pass, so the values stored below are whatever the variables hold after the
            ' two calls.
            Dim alphaOn1Stg As Double
            Dim alphaOn2Stg As Double

            ' A code of zero or less selects side 2, so the side-2 call gets True here and the
            ' side-1 call below gets False; a positive code reverses both flags.
            If DrivingSide(iFirstStage) <= 0 Then
                DrivingSideIs2(iFirstStage) = SoilSpringSetup.SingleStageSurfaceAlpha(alphaOn2Stg, cHBarStages(iFirstStage), True)
            Else
                DrivingSideIs2(iFirstStage) = SoilSpringSetup.SingleStageSurfaceAlpha(alphaOn2Stg, cHBarStages(iFirstStage), False)
            End If


            If DrivingSide(iFirstStage) <= 0 Then

                DrivingSideIs1(iFirstStage) = SoilSpringSetup.SingleStageSurfaceAlpha(alphaOn1Stg, cHBarStages(iFirstStage), False)

            Else
                DrivingSideIs1(iFirstStage) = SoilSpringSetup.SingleStageSurfaceAlpha(alphaOn1Stg, cHBarStages(iFirstStage), True)

            End If

            ' alpha always holds the side-2 angle and beta the side-1 angle, whichever side
            ' drives.
            alpha(iFirstStage) = alphaOn2Stg
            beta(iFirstStage) = alphaOn1Stg

        Next



        ' The function has no declared return type, so it returns an Object; Nothing is returned
        ' and all results reach the caller through the ByRef arrays.
        Return Nothing
    End Function

    ''' <summary>
    ''' Integrates the soil spring reaction R at stage iStage over a node range with the trapezoidal
    ''' rule. Each segment uses the B spring at its upper node i and the A spring at its lower node
    ''' i+1. The result is a force per unit width of the pressure profile.
    ''' </summary>
    Function SoilForceOnWallSide(ByRef wHbar As WallAnalysis.WallSolver,
                            ByRef iStage As Integer,
                            ByRef iStart As Integer,
                            ByRef iEND As Integer,
                            ByRef SoilDrivesAtT1D2 As Boolean,
                            ByRef iAtT1D2 As Integer,
                            ByRef IDIsDefined As Boolean,
                            ByRef The_EL As Double) As Double
        Try

            Dim i As Integer
            Dim iStart1 As Integer
            Dim iEnd1 As Integer
            Dim iGround_iEnd As Integer

            ' The last index of ActiveSpringsA is the deepest node the range may reach; both ends
            ' are clamped against it.
            iGround_iEnd = wHbar.ActiveSpringsA.GetUpperBound(0)

            ' The start is clamped into 0..iGround_iEnd, so a negative or too-large iStart is
            ' pulled back into range.
            iStart1 = Math.Min(iStart, iGround_iEnd)
            iStart1 = Math.Max(iStart1, 0)


            ' The end is clamped into iStart1..iGround_iEnd, so an end given before the start
            ' gives an empty range and a result of 0.
            iEnd1 = iEND
            iEnd1 = Math.Min(iEnd1, iGround_iEnd)
            iEnd1 = Math.Max(iEnd1, iStart1)

            ' When the flag is set, the end is forced to the deepest node and the given iEND is
            ' ignored.
            If SoilDrivesAtT1D2 = True Then
                iEnd1 = iGround_iEnd
            End If
            Dim IDNew As Integer

            If IDIsDefined = False Then

                ' An iAtT1D2 of zero or less selects the active spring set; a positive value
                ' selects the passive one.
                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1

                        ' One trapezoid per segment: for EL(i)=10, EL(i+1)=8 with reactions 5 and
                        ' 15 this adds 0.5*2*(5+15)=20. The function name is the accumulator and
                        ' starts at 0.
                        SoilForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) * (wHbar.ActiveSpringsB(i).R(iStage) + wHbar.ActiveSpringsA(i + 1).R(iStage))

                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        SoilForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) * (wHbar.PassiveSpringsB(i).R(iStage) + wHbar.PassiveSpringsA(i + 1).R(iStage))

                    Next

                End If

            Else

                'Use the value that is defined, not the iStart value.
                IDNew = WallDesign.Find_iAtEL(wHbar, The_EL)
                ' When Find_iAtEL returns a positive index, iEnd1 ends up as the smaller of that
                ' index and iGround_iEnd. This replaces both the clamped iEND and the
                ' SoilDrivesAtT1D2 extension. An index at or below iStart1 makes the loop run zero
                ' times; a result of 0 or less keeps the end found above.
                If IDNew > 0 Then
                    iEnd1 = Math.Max(IDNew, 0) 'Second value is important
                    iEnd1 = Math.Min(IDNew, iGround_iEnd) 'Second value is important
                End If
                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1

                        SoilForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) * (wHbar.ActiveSpringsB(i).R(iStage) + wHbar.ActiveSpringsA(i + 1).R(iStage))

                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        SoilForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) * (wHbar.PassiveSpringsB(i).R(iStage) + wHbar.PassiveSpringsA(i + 1).R(iStage))

                    Next

                End If

            End If

        Catch ex As Exception


            ' Any exception, for example an index past the end of RES.EL or a spring's R array,
            ' makes the whole force 0 rather than a partial sum.
            Return 0.0#

        End Try


    End Function
    ''' <summary>
    ''' Integrates surcharge pressure over the same node range as SoilForceOnWallSide. SurchargeL is
    ''' read at the upper node of each segment and SurchargeK at the lower node. The sign of each
    ''' node value decides which branch counts it.
    ''' </summary>
    Function SurchargeForceOnWallSide(ByRef wHbar As WallAnalysis.WallSolver,
                                      ByRef iStage As Integer,
                                      ByRef iStart As Integer,
                                      ByRef iEND As Integer,
                                      ByRef SoilDrivesAtT1D2 As Boolean,
                                      ByRef iAtT1D2 As Integer,
                                      ByRef IDIsDefined As Boolean,
                                      ByRef The_EL As Double) As Double
        Try

            Dim i As Integer
            Dim iStart1 As Integer
            Dim iEnd1 As Integer
            Dim iGround_iEnd As Integer

            iGround_iEnd = wHbar.ActiveSpringsA.GetUpperBound(0)

            iStart1 = Math.Min(iStart, iGround_iEnd)
            iStart1 = Math.Max(iStart1, 0)


            iEnd1 = iEND
            iEnd1 = Math.Min(iEnd1, iGround_iEnd)
            iEnd1 = Math.Max(iEnd1, iStart1)

            If SoilDrivesAtT1D2 = True Then
                iEnd1 = iGround_iEnd
            End If
            Dim IDNew As Integer

            If IDIsDefined = False Then

                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1

                        ' The active branch keeps only the positive part of each node value; for
                        ' SurchargeL=-3 and SurchargeK=2 the segment uses 0+2=2.
                        SurchargeForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * (Math.Max(wHbar.SurchargeL(i, iStage), 0) + Math.Max(wHbar.SurchargeK(i + 1, iStage), 0))

                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        ' The passive branch keeps only the negative parts and takes the magnitude
                        ' of their sum; with the same values it uses |-3+0|=3. Each node therefore
                        ' counts in at most one branch.
                        SurchargeForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * (Math.Abs((Math.Min(wHbar.SurchargeL(i, iStage), 0) + Math.Min(wHbar.SurchargeK(i + 1, iStage), 0))))

                    Next

                End If

            Else

                'Use the value that is defined, not the iStart value.
                IDNew = WallDesign.Find_iAtEL(wHbar, The_EL)
                If IDNew > 0 Then
                    iEnd1 = Math.Max(IDNew, 0) 'Second value is important
                    iEnd1 = Math.Min(IDNew, iGround_iEnd) 'Second value is important
                End If
                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1

                        SurchargeForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * (Math.Max(wHbar.SurchargeL(i, iStage), 0) + Math.Max(wHbar.SurchargeK(i + 1, iStage), 0))

                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        SurchargeForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * (Math.Abs((Math.Min(wHbar.SurchargeL(i, iStage), 0) + Math.Min(wHbar.SurchargeK(i + 1, iStage), 0))))

                    Next

                End If

            End If

        Catch ex As Exception


            Return 0.0#

        End Try


    End Function

    ''' <summary>
    ''' Integrates water pressure over the node range. WaterPressureO is used when iAtT1D2 is zero
    ''' or less and WaterPressureP otherwise. The same array is read at both nodes of a segment and
    ''' no sign clipping is applied, so negative node values reduce the total.
    ''' </summary>
    Function WaterForceOnWallSide(ByRef wHbar As WallAnalysis.WallSolver,
                                  ByRef iStage As Integer,
                                  ByRef iStart As Integer,
                                  ByRef iEND As Integer,
                                  ByRef SoilDrivesAtT1D2 As Boolean,
                                  ByRef iAtT1D2 As Integer,
                                  ByRef IDIsDefined As Boolean,
                                  ByRef The_EL As Double) As Double
        Try

            Dim i As Integer
            Dim iStart1 As Integer
            Dim iEnd1 As Integer
            Dim iGround_iEnd As Integer

            iGround_iEnd = wHbar.ActiveSpringsA.GetUpperBound(0)

            iStart1 = Math.Min(iStart, iGround_iEnd)
            iStart1 = Math.Max(iStart1, 0)


            iEnd1 = iEND
            iEnd1 = Math.Min(iEnd1, iGround_iEnd)
            iEnd1 = Math.Max(iEnd1, iStart1)

            If SoilDrivesAtT1D2 = True Then
                iEnd1 = iGround_iEnd
            End If
            Dim IDNew As Integer


            If IDIsDefined = False Then

                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1
                        ' Segment EL(i)=6, EL(i+1)=4 with pressures 0 and 20 adds 0.5*2*20=20.
                        WaterForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * ((wHbar.WaterPressureO(i, iStage)) + (wHbar.WaterPressureO(i + 1, iStage)))

                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        WaterForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * ((wHbar.WaterPressureP(i, iStage)) + (wHbar.WaterPressureP(i + 1, iStage)))
                    Next

                End If
            Else
                'Use the value that is defined, not the iStart value.
                IDNew = WallDesign.Find_iAtEL(wHbar, The_EL)
                If IDNew > 0 Then
                    iEnd1 = Math.Max(IDNew, 0) 'Second value is important
                    iEnd1 = Math.Min(IDNew, iGround_iEnd) 'Second value is important
                End If
                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1
                        WaterForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * ((wHbar.WaterPressureO(i, iStage)) + (wHbar.WaterPressureO(i + 1, iStage)))

                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        WaterForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * ((wHbar.WaterPressureP(i, iStage)) + (wHbar.WaterPressureP(i + 1, iStage)))
                    Next

                End If

            End If

        Catch ex As Exception


            Return 0.0#

        End Try


    End Function
    ''' <summary>
    ''' Sums, over the node range, each segment's water force times a lever arm. The lever arm is
    ''' measured from the reference value CenterAtThisEL. The range and array choice match
    ''' WaterForceOnWallSide, so the forces summed are the same segments that function adds up.
    ''' </summary>
    Function WaterMomentOnWallSide(ByRef wHbar As WallAnalysis.WallSolver,
                                ByRef iStage As Integer,
                                ByRef iStart As Integer,
                                ByRef iEND As Integer,
                                ByRef SoilDrivesAtT1D2 As Boolean,
                                ByRef iAtT1D2 As Integer,
                                ByRef IDIsDefined As Boolean,
                                ByRef The_EL As Double,
                               ByRef CenterAtThisEL As Double) As Double

        Try

            Dim i As Integer
            Dim iStart1 As Integer
            Dim iEnd1 As Integer
            Dim iGround_iEnd As Integer

            iGround_iEnd = wHbar.ActiveSpringsA.GetUpperBound(0)

            iStart1 = Math.Min(iStart, iGround_iEnd)
            iStart1 = Math.Max(iStart1, 0)


            iEnd1 = iEND
            iEnd1 = Math.Min(iEnd1, iGround_iEnd)
            iEnd1 = Math.Max(iEnd1, iStart1)

            If SoilDrivesAtT1D2 = True Then
                iEnd1 = iGround_iEnd
            End If

            Dim IDNew As Integer
            Dim Force_Element As Double
            Dim Center_EL As Double
            Dim Depth_To_Center As Double
            Dim EL_Layer As Double


            If IDIsDefined = False Then

                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1
                        ' Segment force, computed the same way as in WaterForceOnWallSide.
                        Force_Element = 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                             * ((wHbar.WaterPressureO(i, iStage)) + (wHbar.WaterPressureO(i + 1, iStage)))
                        EL_Layer = (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1))
                        ' The segment height and its two end pressures go to
                        ' GeometryHelpers.TrapezoidRight_Center, whose result is then taken from
                        ' the top elevation EL(i).
                        Center_EL = GeometryHelpers.TrapezoidRight_Center(EL_Layer, wHbar.WaterPressureO(i, iStage), wHbar.WaterPressureO(i + 1, iStage))
                        Depth_To_Center = wHbar.RES.EL(i) - Center_EL
                        ' The lever arm is EL(i) minus that returned value, less CenterAtThisEL.
                        ' For a force of 20, EL(i)-Center_EL=9.2 and CenterAtThisEL=5 this adds
                        ' 20*4.2=84; values below CenterAtThisEL give negative contributions.
                        WaterMomentOnWallSide += Force_Element * (Depth_To_Center - CenterAtThisEL)

                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        Force_Element = 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                             * ((wHbar.WaterPressureP(i, iStage)) + (wHbar.WaterPressureP(i + 1, iStage)))
                        EL_Layer = (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1))
                        Center_EL = GeometryHelpers.TrapezoidRight_Center(EL_Layer, wHbar.WaterPressureP(i, iStage), wHbar.WaterPressureP(i + 1, iStage))
                        Depth_To_Center = wHbar.RES.EL(i) - Center_EL
                        WaterMomentOnWallSide += Force_Element * (Depth_To_Center - CenterAtThisEL)
                    Next

                End If
            Else
                'Use the value that is defined, not the iStart value.
                IDNew = WallDesign.Find_iAtEL(wHbar, The_EL)
                ' Same end override as in the force functions, so the moment and the force cover
                ' the same segments when given the same arguments.
                If IDNew > 0 Then
                    iEnd1 = Math.Max(IDNew, 0) 'Second value is important
                    iEnd1 = Math.Min(IDNew, iGround_iEnd) 'Second value is important
                End If
                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1
                        Force_Element = 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * ((wHbar.WaterPressureO(i, iStage)) + (wHbar.WaterPressureO(i + 1, iStage)))
                        EL_Layer = (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1))
                        Center_EL = GeometryHelpers.TrapezoidRight_Center(EL_Layer, wHbar.WaterPressureO(i, iStage), wHbar.WaterPressureO(i + 1, iStage))
                        Depth_To_Center = wHbar.RES.EL(i) - Center_EL
                        WaterMomentOnWallSide += Force_Element * (Depth_To_Center - CenterAtThisEL)
                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        Force_Element = 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                             * ((wHbar.WaterPressureP(i, iStage)) + (wHbar.WaterPressureP(i + 1, iStage)))
                        EL_Layer = (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1))
                        Center_EL = GeometryHelpers.TrapezoidRight_Center(EL_Layer, wHbar.WaterPressureP(i, iStage), wHbar.WaterPressureP(i + 1, iStage))
                        Depth_To_Center = wHbar.RES.EL(i) - Center_EL
                        WaterMomentOnWallSide += Force_Element * (Depth_To_Center - CenterAtThisEL)
                    Next

                End If

            End If
        Catch ex As Exception


            Return 0.0#

        End Try


    End Function
    ''' <summary>
    ''' Integrates the earthquake load over the node range. EarthquakeAd is read at the upper node
    ''' of each segment and EarthquakeAc at the lower node. Values are split by sign as in
    ''' SurchargeForceOnWallSide.
    ''' </summary>
    Function EQForceOnWallSide(ByRef wHbar As WallAnalysis.WallSolver,
                           ByRef iStage As Integer,
                           ByRef iStart As Integer,
                           ByRef iEND As Integer,
                           ByRef SoilDrivesAtT1D2 As Boolean,
                           ByRef iAtT1D2 As Integer,
                            ByRef IDIsDefined As Boolean,
                            ByRef The_EL As Double) As Double
        Try

            Dim i As Integer
            Dim iStart1 As Integer
            Dim iEnd1 As Integer
            Dim iGround_iEnd As Integer

            iGround_iEnd = wHbar.ActiveSpringsA.GetUpperBound(0)

            iStart1 = Math.Min(iStart, iGround_iEnd)
            iStart1 = Math.Max(iStart1, 0)


            iEnd1 = iEND
            iEnd1 = Math.Min(iEnd1, iGround_iEnd)
            iEnd1 = Math.Max(iEnd1, iStart1)

            If SoilDrivesAtT1D2 = True Then
                iEnd1 = iGround_iEnd
            End If

            Dim IDNew As Integer


            If IDIsDefined = False Then

                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1

                        ' Only positive node values count here; for EarthquakeAd=4 and
                        ' EarthquakeAc=-1 over a 2-unit segment this adds 0.5*2*(4+0)=4.
                        EQForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * ((Math.Max(wHbar.EarthquakeAd(i, iStage), 0)) + (Math.Max(wHbar.EarthquakeAc(i + 1, iStage), 0)))
                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        ' Only negative node values count here, as a magnitude; the same numbers
                        ' add 0.5*2*|0+(-1)|=1.
                        EQForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                             * (Math.Abs((Math.Min(wHbar.EarthquakeAd(i, iStage), 0) + Math.Min(wHbar.EarthquakeAc(i + 1, iStage), 0))))
                    Next

                End If
            Else
                'Use the value that is defined, not the iStart value.
                IDNew = WallDesign.Find_iAtEL(wHbar, The_EL)
                If IDNew > 0 Then
                    iEnd1 = Math.Max(IDNew, 0) 'Second value is important
                    iEnd1 = Math.Min(IDNew, iGround_iEnd) 'Second value is important
                End If
                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1

                        EQForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * ((Math.Max(wHbar.EarthquakeAd(i, iStage), 0)) + (Math.Max(wHbar.EarthquakeAc(i + 1, iStage), 0)))
                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        EQForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                                * (Math.Abs((Math.Min(wHbar.EarthquakeAd(i, iStage), 0) + Math.Min(wHbar.EarthquakeAc(i + 1, iStage), 0))))
                    Next

                End If
            End If
        Catch ex As Exception


            Return 0.0#

        End Try


    End Function

    ''' <summary>
    ''' Integrates a load array over the node range. WaveLoad is used when iAtT1D2 is zero or less
    ''' and LoadZ otherwise, at both nodes of each segment, with no sign clipping.
    ''' </summary>
    Function WaveForceOnWallSide(ByRef wHbar As WallAnalysis.WallSolver,
                           ByRef iStage As Integer,
                           ByRef iStart As Integer,
                           ByRef iEND As Integer,
                           ByRef SoilDrivesAtT1D2 As Boolean,
                           ByRef iAtT1D2 As Integer,
                            ByRef IDIsDefined As Boolean,
                            ByRef The_EL As Double) As Double
        Try

            Dim i As Integer
            Dim iStart1 As Integer
            Dim iEnd1 As Integer
            Dim iGround_iEnd As Integer

            iGround_iEnd = wHbar.ActiveSpringsA.GetUpperBound(0)

            iStart1 = Math.Min(iStart, iGround_iEnd)
            iStart1 = Math.Max(iStart1, 0)


            iEnd1 = iEND
            iEnd1 = Math.Min(iEnd1, iGround_iEnd)
            iEnd1 = Math.Max(iEnd1, iStart1)

            If SoilDrivesAtT1D2 = True Then
                iEnd1 = iGround_iEnd
            End If

            Dim IDNew As Integer


            If IDIsDefined = False Then

                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1

                        ' Trapezoid over one segment of WaveLoad; a node value of 0 at both ends
                        ' adds nothing.
                        WaveForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * ((wHbar.WaveLoad(i, iStage)) + (wHbar.WaveLoad(i + 1, iStage)))
                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        ' The positive-iAtT1D2 branch reads LoadZ instead of WaveLoad, with the
                        ' same integration.
                        WaveForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                             * ((wHbar.LoadZ(i, iStage)) + (wHbar.LoadZ(i + 1, iStage)))
                    Next

                End If
            Else
                'Use the value that is defined, not the iStart value.
                IDNew = WallDesign.Find_iAtEL(wHbar, The_EL)
                If IDNew > 0 Then
                    iEnd1 = Math.Max(IDNew, 0) 'Second value is important
                    iEnd1 = Math.Min(IDNew, iGround_iEnd) 'Second value is important
                End If
                If iAtT1D2 <= 0 Then


                    For i = iStart1 To iEnd1 - 1

                        WaveForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                             * ((wHbar.WaveLoad(i, iStage)) + (wHbar.WaveLoad(i + 1, iStage)))
                    Next


                Else

                    For i = iStart1 To iEnd1 - 1

                        WaveForceOnWallSide += 0.5 * (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                                * ((wHbar.LoadZ(i, iStage)) + (wHbar.LoadZ(i + 1, iStage)))
                    Next

                End If


            End If
        Catch ex As Exception


            Return 0.0#

        End Try


    End Function
    ''' <summary>
    ''' Ratio of a force to AreaOfWall times Pressure1, never returned below Pressure2. For
    ''' ForceOnWall=30, AreaOfWall=2, Pressure1=5 the ratio is 3; with Pressure2=0.25 the result
    ''' stays 3. None of the ByRef arguments are modified.
    ''' </summary>
    Function CalcEquivalentK(ByRef ForceOnWall As Double,
                               ByRef AreaOfWall As Double,
                               ByRef Pressure1 As Double,
                               ByRef Pressure2 As Double) As Double
        Try
            ' A zero product is turned into an exception so that it reaches the same fallback as
            ' any other failure, instead of giving an infinite or NaN ratio.
            If AreaOfWall * Pressure1 = 0 Then Throw New DivideByZeroException()
            CalcEquivalentK = ForceOnWall / (AreaOfWall * Pressure1)
        Catch ex As Exception
            ' On any failure the ratio comes from a stored resource value read by index.
            CalcEquivalentK = BinaryResources.GetDouble(9)
        End Try


        ' The floor is applied after the Try, so it also holds for the fallback value.
        CalcEquivalentK = Math.Max(CalcEquivalentK, Pressure2)


    End Function


    ''' <summary>
    ''' Depth-weighted average of the vertical stress Sv over the node range, using the same range
    ''' rules and active/passive choice as SoilForceOnWallSide. Segment sums are divided by the
    ''' total elevation span and halved at the end, which equals averaging each segment's trapezoid.
    ''' </summary>
    Function AverageSoilVerticalForceOnWallSide(ByRef wHbar As WallAnalysis.WallSolver,
                                ByRef iStage As Integer,
                                ByRef iStart As Integer,
                                ByRef iEND As Integer,
                                ByRef SoilDrivesAtT1D2 As Boolean,
                                ByRef iAtT1D2 As Integer,
                                ByRef IDIsDefined As Boolean,
                                ByRef The_EL As Double) As Double

        ' These are declared before the Try so the averaging step after it can still read the
        ' final range.
        Dim i As Integer
        Dim iStart1 As Integer
        Dim iEnd1 As Integer

        Try

            Dim iGround_iEnd As Integer

            iGround_iEnd = wHbar.ActiveSpringsA.GetUpperBound(0)

            iStart1 = Math.Min(iStart, iGround_iEnd)
            iStart1 = Math.Max(iStart1, 0)


            iEnd1 = iEND
            iEnd1 = Math.Min(iEnd1, iGround_iEnd)
            iEnd1 = Math.Max(iEnd1, iStart1)

            If SoilDrivesAtT1D2 = True Then
                iEnd1 = iGround_iEnd
            End If

            Dim IDNew As Integer

            If IDIsDefined = False Then

                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1

                        ' The 0.5 of the trapezoidal rule is left out here and applied once to the
                        ' whole sum on return.
                        AverageSoilVerticalForceOnWallSide += (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * (wHbar.ActiveSpringsB(i).Sv(iStage) + wHbar.ActiveSpringsA(i + 1).Sv(iStage))
                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        AverageSoilVerticalForceOnWallSide += (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * (wHbar.PassiveSpringsB(i).Sv(iStage) + wHbar.PassiveSpringsA(i + 1).Sv(iStage))
                    Next

                End If
            Else
                'Use the value that is defined, not the iStart value.
                IDNew = WallDesign.Find_iAtEL(wHbar, The_EL)
                If IDNew > 0 Then
                    iEnd1 = Math.Max(IDNew, 0) 'Second value is important
                    iEnd1 = Math.Min(IDNew, iGround_iEnd) 'Second value is important
                End If
                If iAtT1D2 <= 0 Then

                    For i = iStart1 To iEnd1 - 1

                        AverageSoilVerticalForceOnWallSide += (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * (wHbar.ActiveSpringsB(i).Sv(iStage) + wHbar.ActiveSpringsA(i + 1).Sv(iStage))
                    Next

                Else

                    For i = iStart1 To iEnd1 - 1

                        AverageSoilVerticalForceOnWallSide += (wHbar.RES.EL(i) - wHbar.RES.EL(i + 1)) _
                            * (wHbar.PassiveSpringsB(i).Sv(iStage) + wHbar.PassiveSpringsA(i + 1).Sv(iStage))
                    Next

                End If
            End If

        Catch ex As Exception


            ' Returning here skips the averaging step below.
            Return 0.0#

        End Try
        ' Divides by the elevation span of the range that was actually used, so with IDIsDefined
        ' the span follows the overridden end. A single-node range has a sum of 0 and is not
        ' divided.
        If iStart1 <> iEnd1 Then
            AverageSoilVerticalForceOnWallSide /= (wHbar.RES.EL(iStart1) - wHbar.RES.EL(iEnd1))
        End If

        ' Example: EL 10, 8, 6 with node-pair sums 20 and 40 give 2*20+2*40=120, divided by the
        ' span 4 gives 30, and halving gives 15, the weighted mean of the segment averages 10 and
        ' 20.
        Return AverageSoilVerticalForceOnWallSide * 0.5

    End Function


    ''' <summary>
    ''' Returns True as soon as any slave element is active at some stage. Walls are checked first,
    ''' then Supports2, then Anchors; if none is found the result is False.
    ''' </summary>
    Function SlaveElementsExist(ByRef section As SummaryTableBuilder.DesignSection) As Boolean
        Dim wallIndex As Integer
        Dim structureStageIndex As Integer
        SlaveElementsExist = False
        ' Both wall and stage loops run up to and including the counts returned by the section,
        ' and activity comes from section.WallIsActive for each wall and stage.
        For wallIndex = 0 To section.GetNumberOfWalls()
            If section.Walls(wallIndex).MyWall.IsSlave Then
                For structureStageIndex = 0 To section.GetNumberOfStages()
                    If section.WallIsActive(wallIndex, structureStageIndex) Then
                        Return True
                    End If
                Next
            End If
        Next
        ' Supports carry their own IsActive array per stage, so the stage range here comes from
        ' that array's upper bound rather than from the section.
        If section.Supports2.Count <> 0 Then
            For wallIndex = 0 To section.Supports2.Count - 1
                If section.Supports2(wallIndex).IsSlave Then
                    For structureStageIndex = 0 To section.Supports2(wallIndex).IsActive.GetUpperBound(0)
                        If section.Supports2(wallIndex).IsActive(structureStageIndex) Then
                            Return True
                        End If
                    Next
                End If
            Next
        End If
        ' Anchors are checked the same way as supports, each against its own IsActive array.
        If section.Anchors.Count <> 0 Then
            For wallIndex = 0 To section.Anchors.Count - 1
                If section.Anchors(wallIndex).IsSlave Then
                    For structureStageIndex = 0 To section.Anchors(wallIndex).IsActive.GetUpperBound(0)
                        If section.Anchors(wallIndex).IsActive(structureStageIndex) Then
                            Return True
                        End If
                    Next
                End If
            Next
        End If


        ' Reached only when no slave wall, support or anchor is active at any checked stage.
        Return False


    End Function

End Module
