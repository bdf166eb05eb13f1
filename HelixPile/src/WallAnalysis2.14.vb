' Reworks the soil pressures that a wall solver holds on its springs, one wall side at a time:
' profile -1 uses the active springs, profile 1 the passive springs, and a ProNo of 0 runs both.
' One path goes from AdjustPressuresOnWallEnhancedActive through
' ApplyLinearInterpolationSmoothing, which splits the wall into runs of equal soil index, redraws
' each run as a piecewise-linear profile and then restores the thrust it measured before. The
' other path goes from AdjustPressuresOnWallEnhancedSingleLayer into an iterative loop that
' smooths each run, rescales the side to its starting thrust and stops once the thrust matches and
' the oscillation has dropped enough. Element indices run from the current step (clamped at 0)
' down to the last index of wprof.RES.EL, and ErrNo is the slot read and written in every spring's
' R, q and n arrays.
Partial Module WallAnalysis2
    Partial Public Class AnalysisSettings

        ''' <summary>
        ''' Entry point for the interpolation path. Returns at once when RES.EL's upper bound is
        ''' below 2, which guarantees at least three elements. ActualStepNum becomes the top index,
        ''' clamped so a negative step starts at element 0.
        ''' </summary>
        Private Sub AdjustPressuresOnWallEnhancedActive(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver, ByRef ActualStepNum As Integer,
                                                ByRef ProNo As Integer, ByRef ArcezioneErr As StageListHelpers.StageSettings, ByRef tettonica As CountryLookup.ProjectModel,
                                                ByRef WPartSol As SummaryTableBuilder.DesignSection, ByRef actmax As Integer)

            Dim globalLastElement As Integer = wprof.RES.EL.GetUpperBound(0)
            If globalLastElement < 2 Then Return

            Dim currentWallBottom As Integer = globalLastElement
            Dim currentWallTop As Integer = Math.Max(0, ActualStepNum)

            Dim profilesToProcess() As Integer
            ' A ProNo of 0 processes the active side first and then the passive side; any other
            ' value is passed through as the only profile.
            If ProNo = 0 Then
                profilesToProcess = {-1, 1}
            Else
                profilesToProcess = {ProNo}
            End If

            For Each currentProfile As Integer In profilesToProcess
                ApplyLinearInterpolationSmoothing(ErrNo, wprof, currentProfile, currentWallTop,
                                                                  currentWallBottom)
            Next
        End Sub

        ''' <summary>
        ''' Records the side's thrust before any change and uses it as the target. It then rewrites
        ''' each soil run, removes negative pressures and calls RestoreThrustBalance only when the
        ''' relative thrust change exceeds the tolerance from GetDouble(456). For example, a target
        ''' of 100 and a new thrust of 90 gives a deviation of 0.1, which triggers the restore if
        ''' the tolerance is smaller.
        ''' </summary>
        Private Sub ApplyLinearInterpolationSmoothing(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver,
                                                                     ByRef currentProfile As Integer,
                                                                     ByRef currentWallTop As Integer,
                                                                     ByRef currentWallBottom As Integer)

            Dim convergenceTarget As Double = CalculateWallThrustUpward(ErrNo, wprof, currentProfile,
                                                                        currentWallTop, currentWallBottom)

            ' Filled bottom run first, so the layers are rewritten from the wall foot upward.
            Dim soilLayerRanges As New List(Of Integer())
            IdentifySoilIndexRanges(ErrNo, wprof, currentProfile, currentWallTop,
                                                             currentWallBottom, soilLayerRanges)

            For Each layerRange In soilLayerRanges
                Dim layerStart As Integer = layerRange(0)
                Dim layerEnd As Integer = layerRange(1)

                ApplyLinearInterpolationsInLayerSimplified(ErrNo, wprof, currentProfile,
                                                                                   layerStart, layerEnd)
            Next

            ' The final Boolean is True for every profile except -1, so the active side is told it
            ' is not the passive side.
            EliminateNegativePressuresOnly(ErrNo, wprof, currentProfile,
                                                                currentWallTop, currentWallBottom,
                                                                currentProfile <> -1)

            Dim currentThrust As Double = CalculateWallThrustUpward(ErrNo, wprof, currentProfile,
                                                                    currentWallTop, currentWallBottom)
            Dim thrustDeviation As Double = Math.Abs(currentThrust - convergenceTarget) / convergenceTarget

            If thrustDeviation > BinaryResources.GetDouble(456) Then
                RestoreThrustBalance(ErrNo, wprof, currentProfile,
                                                                  currentWallTop, currentWallBottom,
                                                                  convergenceTarget, currentProfile <> -1)
            End If
        End Sub

        ''' <summary>
        ''' Redraws one soil run as a single straight line by elevation. It scans down for the first
        ''' element whose B spring R exceeds GetDouble(8), scans up for the last element whose A
        ''' spring R does, and joins those two values. Runs shorter than two elements are skipped,
        ''' and nothing changes if either scan finds no element.
        ''' </summary>
        Private Sub ApplyLinearInterpolationToLayer(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver,
                                                                       ByRef currentProfile As Integer,
                                                                       ByRef soilLayerStart As Integer,
                                                                       ByRef soilLayerEnd As Integer)

            If Not soilLayerEnd - soilLayerStart + 1 >= 2 Then Return

            Dim maxElement As Integer = -1
            Dim maxStress As Double = BinaryResources.GetDouble(8)
            For i As Integer = soilLayerStart To soilLayerEnd
                Dim iStressElement As Double
                ' A profile other than -1 or 1 leaves iStressElement at the Double default, so the
                ' scan finds nothing.
                Select Case currentProfile
                    Case -1
                        iStressElement = wprof.ActiveSpringsB(i).R(ErrNo)
                    Case 1
                        iStressElement = wprof.PassiveSpringsB(i).R(ErrNo)
                End Select
                If iStressElement > BinaryResources.GetDouble(8) Then
                    maxElement = i
                    maxStress = iStressElement
                    Exit For
                End If
            Next i

            Dim minElement As Integer = -1
            Dim minStress As Double = BinaryResources.GetDouble(8)
            For i As Integer = soilLayerEnd To soilLayerStart Step -1
                Dim iStressElement As Double
                Select Case currentProfile
                    Case -1
                        iStressElement = wprof.ActiveSpringsA(i).R(ErrNo)
                    Case 1
                        iStressElement = wprof.PassiveSpringsA(i).R(ErrNo)
                End Select
                If iStressElement > BinaryResources.GetDouble(8) Then
                    minElement = i
                    minStress = iStressElement
                    Exit For
                End If
            Next i


            If maxElement = -1 Or minElement = -1 Then Return

            ' When both scans stop on the same element, both sides of that element get the two
            ' values summed and divided by GetDouble(11), and no line is drawn.
            If maxElement = minElement Then
                Dim TrustStress As Double = (maxStress + minStress) / BinaryResources.GetDouble(11)
                Select Case currentProfile
                    Case -1
                        wprof.ActiveSpringsA(maxElement).R(ErrNo) = TrustStress
                        wprof.ActiveSpringsB(maxElement).R(ErrNo) = TrustStress
                        wprof.ActiveSpringsA(maxElement).q(ErrNo) = TrustStress
                        wprof.ActiveSpringsB(maxElement).q(ErrNo) = TrustStress
                    Case 1
                        wprof.PassiveSpringsA(maxElement).R(ErrNo) = TrustStress
                        wprof.PassiveSpringsB(maxElement).R(ErrNo) = TrustStress
                        wprof.PassiveSpringsA(maxElement).q(ErrNo) = TrustStress
                        wprof.PassiveSpringsB(maxElement).q(ErrNo) = TrustStress
                End Select
            Else
                ' The ratio is 0 at maxElement and 1 at minElement. For example, elevations 10 and
                ' 6 with an element at 8 give a ratio of 0.5, so the element gets the value
                ' halfway between the two stresses.
                Dim StressQuotaMax As Double = wprof.RES.EL(maxElement)
                Dim StressQuotaMin As Double = wprof.RES.EL(minElement)
                Dim range As Double = StressQuotaMax - StressQuotaMin
                ' A non-positive elevation span (within GetDouble(8)) returns without writes,
                ' which also prevents a division by zero below.
                If range <= BinaryResources.GetDouble(8) Then Return

                For i As Integer = maxElement To minElement
                    Dim currentElevation As Double = wprof.RES.EL(i)
                    Dim stressRatio As Double = (StressQuotaMax - currentElevation) / range
                    Dim interpolatedStress As Double = maxStress + stressRatio * (minStress - maxStress)

                    ' The layer's first element keeps its A side and its last element keeps its B
                    ' side, because those sides face neighbouring runs with a different soil
                    ' index.
                    If i = soilLayerStart Then
                        Select Case currentProfile
                            Case -1
                                wprof.ActiveSpringsB(i).R(ErrNo) = interpolatedStress
                                wprof.ActiveSpringsB(i).q(ErrNo) = interpolatedStress
                            Case 1
                                wprof.PassiveSpringsB(i).R(ErrNo) = interpolatedStress
                                wprof.PassiveSpringsB(i).q(ErrNo) = interpolatedStress
                        End Select
                    ElseIf i = soilLayerEnd Then
                        Select Case currentProfile
                            Case -1
                                wprof.ActiveSpringsA(i).R(ErrNo) = interpolatedStress
                                wprof.ActiveSpringsA(i).q(ErrNo) = interpolatedStress
                            Case 1
                                wprof.PassiveSpringsA(i).R(ErrNo) = interpolatedStress
                                wprof.PassiveSpringsA(i).q(ErrNo) = interpolatedStress

                        End Select
                    Else
                        Select Case currentProfile
                            Case -1
                                wprof.ActiveSpringsA(i).R(ErrNo) = interpolatedStress
                                wprof.ActiveSpringsB(i).R(ErrNo) = interpolatedStress
                                wprof.ActiveSpringsA(i).q(ErrNo) = interpolatedStress
                                wprof.ActiveSpringsB(i).q(ErrNo) = interpolatedStress
                            Case 1
                                wprof.PassiveSpringsA(i).R(ErrNo) = interpolatedStress
                                wprof.PassiveSpringsB(i).R(ErrNo) = interpolatedStress
                                wprof.PassiveSpringsA(i).q(ErrNo) = interpolatedStress
                                wprof.PassiveSpringsB(i).q(ErrNo) = interpolatedStress
                        End Select
                    End If
                Next i
            End If
        End Sub

        ''' <summary>
        ''' Used by the interpolation path. The stressed part of the run is bounded by the first B
        ''' spring from the top and the last A spring from the bottom whose R exceeds GetDouble(8).
        ''' The method builds control points from the n values at both ends and at every interior
        ''' element where the A and B values of n differ. It then rewrites R and n between the
        ''' bounds by interpolating over elevation, and it does not touch q.
        ''' </summary>
        Private Sub ApplyLinearInterpolationsInLayerSimplified(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver,
                                                                     ByRef currentProfile As Integer,
                                                                     ByRef soilLayerStart As Integer,
                                                                     ByRef soilLayerEnd As Integer)

            Dim stressStart As Integer = soilLayerStart
            Dim stressEnd As Integer = soilLayerEnd

            ' Any profile of 0 or less takes the active springs; all other values take the passive
            ' ones.
            If currentProfile <= 0 Then
                For i As Integer = soilLayerStart To soilLayerEnd
                    If wprof.ActiveSpringsB(i).R(ErrNo) > BinaryResources.GetDouble(8) Then
                        stressStart = i
                        Exit For
                    End If
                Next i

                For i As Integer = soilLayerEnd To soilLayerStart Step -1
                    If wprof.ActiveSpringsA(i).R(ErrNo) > BinaryResources.GetDouble(8) Then
                        stressEnd = i
                        Exit For
                    End If
                Next i
            Else
                For i As Integer = soilLayerStart To soilLayerEnd
                    If wprof.PassiveSpringsB(i).R(ErrNo) > BinaryResources.GetDouble(8) Then
                        stressStart = i
                        Exit For
                    End If
                Next i

                For i As Integer = soilLayerEnd To soilLayerStart Step -1
                    If wprof.PassiveSpringsA(i).R(ErrNo) > BinaryResources.GetDouble(8) Then
                        stressEnd = i
                        Exit For
                    End If
                Next i
            End If

            ' If neither bound moved, the run either has pressure at both ends or none at all.
            ' This check returns only in the second case, so a run with no pressure stays
            ' untouched.
            If stressStart = soilLayerStart And stressEnd = soilLayerEnd Then
                Dim allZero As Boolean = True
                For i As Integer = soilLayerStart To soilLayerEnd
                    If currentProfile <= 0 Then
                        If wprof.ActiveSpringsB(i).R(ErrNo) > BinaryResources.GetDouble(8) Or wprof.ActiveSpringsA(i).R(ErrNo) > BinaryResources.GetDouble(8) Then
                            allZero = False
                            Exit For
                        End If
                    Else
                        If wprof.PassiveSpringsB(i).R(ErrNo) > BinaryResources.GetDouble(8) Or wprof.PassiveSpringsA(i).R(ErrNo) > BinaryResources.GetDouble(8) Then
                            allZero = False
                            Exit For
                        End If
                    End If
                Next i
                If allZero Then Return
            End If

            Dim controlPointElevations As New List(Of Double)
            Dim controlPointStresses As New List(Of Double)

            If currentProfile <= 0 Then
                controlPointStresses.Add(wprof.ActiveSpringsB(stressStart).n(ErrNo))
                controlPointElevations.Add(wprof.RES.EL(stressStart))

                ' Only interior elements where n jumps between the A and B sides become control
                ' points. Each one gets the sum of both sides times GetDouble(17), so the kink at
                ' that element is kept while the straight parts between kinks are redrawn.
                For i As Integer = stressStart + 1 To stressEnd - 1
                    If wprof.ActiveSpringsA(i).n(ErrNo) <> wprof.ActiveSpringsB(i).n(ErrNo) Then
                        controlPointElevations.Add(wprof.RES.EL(i))
                        controlPointStresses.Add(BinaryResources.GetDouble(17) * (wprof.ActiveSpringsA(i).n(ErrNo) + wprof.ActiveSpringsB(i).n(ErrNo)))
                    End If
                Next i

                controlPointStresses.Add(wprof.ActiveSpringsA(stressEnd).n(ErrNo))
                controlPointElevations.Add(wprof.RES.EL(stressEnd))

                For i As Integer = stressStart To stressEnd
                    Dim stressQuota As Double = wprof.RES.EL(i)
                    Dim thrustStress As Double = InterpolateFromControlPoints(stressQuota,
                                                                            controlPointElevations,
                                                                            controlPointStresses)

                    ' The boundary elements get only their inner side rewritten; the other side
                    ' keeps its value from the neighbouring run.
                    If i = stressStart Then
                        wprof.ActiveSpringsB(i).R(ErrNo) = thrustStress
                        wprof.ActiveSpringsB(i).n(ErrNo) = thrustStress
                    ElseIf i = stressEnd Then
                        wprof.ActiveSpringsA(i).R(ErrNo) = thrustStress
                        wprof.ActiveSpringsA(i).n(ErrNo) = thrustStress
                    Else
                        wprof.ActiveSpringsA(i).R(ErrNo) = thrustStress
                        wprof.ActiveSpringsB(i).R(ErrNo) = thrustStress
                        wprof.ActiveSpringsA(i).n(ErrNo) = thrustStress
                        wprof.ActiveSpringsB(i).n(ErrNo) = thrustStress
                    End If
                Next i
            Else
                controlPointStresses.Add(wprof.PassiveSpringsB(stressStart).n(ErrNo))
                controlPointElevations.Add(wprof.RES.EL(stressStart))

                For i As Integer = stressStart + 1 To stressEnd - 1
                    If wprof.PassiveSpringsA(i).n(ErrNo) <> wprof.PassiveSpringsB(i).n(ErrNo) Then
                        controlPointElevations.Add(wprof.RES.EL(i))
                        controlPointStresses.Add(BinaryResources.GetDouble(17) * (wprof.PassiveSpringsA(i).n(ErrNo) + wprof.PassiveSpringsB(i).n(ErrNo)))
                    End If
                Next i

                controlPointStresses.Add(wprof.PassiveSpringsA(stressEnd).n(ErrNo))
                controlPointElevations.Add(wprof.RES.EL(stressEnd))

                For i As Integer = stressStart To stressEnd
                    Dim stressQuota As Double = wprof.RES.EL(i)
                    Dim thrustStress As Double = InterpolateFromControlPoints(stressQuota,
                                                                                    controlPointElevations,
                                                                                    controlPointStresses)

                    If i = stressStart Then
                        wprof.PassiveSpringsB(i).R(ErrNo) = thrustStress
                        wprof.PassiveSpringsB(i).n(ErrNo) = thrustStress
                    ElseIf i = stressEnd Then
                        wprof.PassiveSpringsA(i).R(ErrNo) = thrustStress
                        wprof.PassiveSpringsA(i).n(ErrNo) = thrustStress
                    Else
                        wprof.PassiveSpringsA(i).R(ErrNo) = thrustStress
                        wprof.PassiveSpringsB(i).R(ErrNo) = thrustStress
                        wprof.PassiveSpringsA(i).n(ErrNo) = thrustStress
                        wprof.PassiveSpringsB(i).n(ErrNo) = thrustStress
                    End If
                Next i
            End If
        End Sub

        ''' <summary>
        ''' Piecewise-linear lookup that works whether the control X values rise or fall. The first
        ''' segment that brackets the target is used. For example, segments from x0=10 to x1=8 with
        ''' a target of 9 give t=0.5 and a result halfway between y0 and y1. An empty list returns
        ''' GetDouble(8), and a single point returns its own Y for every target.
        ''' </summary>
        Private Function InterpolateFromControlPoints(ByRef X_TARGET As Double,
                                            ByRef CP_X As List(Of Double), ByRef CP_Y As List(Of Double)) As Double
            If CP_X.Count = 0 Then
                Return BinaryResources.GetDouble(8)
            ElseIf CP_X.Count = 1 Then
                Return CP_Y(0)
            End If

            For i As Integer = 0 To CP_X.Count - 2
                Dim x0 As Double = CP_X(i)
                Dim x1 As Double = CP_X(i + 1)
                Dim y0 As Double = CP_Y(i)
                Dim y1 As Double = CP_Y(i + 1)

                If X_TARGET <= x0 And X_TARGET >= x1 Or
                   X_TARGET >= x0 And X_TARGET <= x1 Then

                    ' Points closer together in X than GetDouble(240) take the sum of both Y
                    ' values divided by GetDouble(11), so the division by x1-x0 is skipped.
                    If Math.Abs(x0 - x1) < BinaryResources.GetDouble(240) Then
                        Return (y0 + y1) / BinaryResources.GetDouble(11)
                    Else
                        Dim t As Double = (X_TARGET - x0) / (x1 - x0)
                        Return y0 + t * (y1 - y0)
                    End If
                End If
            Next i

            ' A target outside every segment is clamped: above the first X it takes the first Y,
            ' otherwise the last Y. This matches control points listed from the highest elevation
            ' to the lowest.
            If X_TARGET > CP_X(0) Then
                Return CP_Y(0)
            Else
                Return CP_Y(CP_X.Count - 1)
            End If
        End Function

        ''' <summary>
        ''' Entry point for the iterative path. It uses the same element bounds and profile choice
        ''' as AdjustPressuresOnWallEnhancedActive, and IsRankine is passed through to choose the
        ''' smoothing weights.
        ''' </summary>
        Private Sub AdjustPressuresOnWallEnhancedSingleLayer(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver,
                                          ByRef ActualStepNum As Integer, ByRef ProNo As Integer,
                                          ByRef IsRankine As Boolean)
            Dim globalLastElement As Integer = wprof.RES.EL.GetUpperBound(0)
            If globalLastElement < 2 Then Return

            Dim currentWallBottom As Integer = globalLastElement
            Dim currentWallTop As Integer = Math.Max(0, ActualStepNum)

            Dim profilesToProcess() As Integer
            If ProNo = 0 Then
                profilesToProcess = {-1, 1}
            Else
                profilesToProcess = {ProNo}
            End If
            For Each currentProfile As Integer In profilesToProcess
                ApplyFinalIterativeSmoothing(ErrNo, wprof, currentProfile, currentWallTop,
                                                                              currentWallBottom, IsRankine)
            Next
        End Sub

        ''' <summary>
        ''' Runs up to GetInt(2) rounds of neighbour smoothing on one side. After each round the
        ''' side is rescaled by target/current whenever the thrust drifts more than GetDouble(456)
        ''' from its starting value. Because CalculateWallThrust is linear in the A-side R values
        ''' and ApplyThrustScaling scales all of them, one rescale brings the thrust back to the
        ''' target exactly.
        ''' </summary>
        Private Sub ApplyFinalIterativeSmoothing(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver,
                                                                       ByRef currentProfile As Integer,
                                                                       ByRef currentWallTop As Integer,
                                                                       ByRef currentWallBottom As Integer,
                                                                       ByRef IsRankine As Boolean)

            Dim convergenceTarget As Double = CalculateWallThrust(ErrNo, wprof, currentProfile,
                                                                      currentWallTop, currentWallBottom)
            ' Read once before the loop, so every round uses the same sorted elevations.
            Dim localMyCFSElevations() As Double = GetAllMyCFSCriticalElevations()

            Dim maxIterations As Integer = BinaryResources.GetInt(2)
            Dim thrustTolerance As Double = BinaryResources.GetDouble(456)
            Dim oscillationTolerance As Double = BinaryResources.GetDouble(286)

            Dim initialOscillationLevel As Double = MeasureOscillationLevel(wprof, currentProfile,
                                                                                 currentWallTop,
                                                                                 currentWallBottom, ErrNo)

            For iteration As Integer = 1 To maxIterations
                ApplyMyCFSLayerAwareSmoothing(ErrNo, wprof, currentProfile, currentWallTop,
                                                                    currentWallBottom, IsRankine, iteration,
                                                                    localMyCFSElevations)
                Dim currentThrust As Double = CalculateWallThrust(ErrNo, wprof, currentProfile,
                                                                      currentWallTop, currentWallBottom)

                Dim thrustError As Double = Math.Abs(currentThrust - convergenceTarget) / convergenceTarget

                If thrustError > thrustTolerance Then
                    Dim scaleFactor As Double = convergenceTarget / currentThrust
                    ApplyThrustScaling(ErrNo, wprof, currentProfile,
                                           currentWallTop, currentWallBottom, scaleFactor)
                End If

                Dim currentOscillationLevel As Double = MeasureOscillationLevel(wprof, currentProfile,
                                                                                       currentWallTop,
                                                                                       currentWallBottom, ErrNo)
                ' Improvement is measured against the oscillation before the first round, not the
                ' previous round. For example, 0.2 at the start and 0.15 now gives 0.25.
                Dim improvementRatio As Double = (initialOscillationLevel - currentOscillationLevel) /
                                                 initialOscillationLevel

                ' The loop ends early only when both conditions hold: thrust within tolerance and
                ' improvement at least GetDouble(286). Otherwise all rounds run.
                If thrustError <= thrustTolerance And improvementRatio >= oscillationTolerance Then
                    Exit For
                End If
            Next iteration
        End Sub

        ''' <summary>
        ''' Gathers the Y of every Candidates reference point and sorts it in ascending order. Index
        ''' 0 is therefore the lowest elevation and the last index is the highest, which
        ''' ApplyLayerAwareMyCFSSmoothing relies on.
        ''' </summary>
        Private Function GetAllMyCFSCriticalElevations() As Double()
            Dim nsqLast As Integer = Candidates.GetUpperBound(0)
            Dim criticalElevations As New List(Of Double)

            For iStratum As Integer = 0 To nsqLast
                criticalElevations.Add(Candidates(iStratum).ReferencePoint.Y)
            Next iStratum

            criticalElevations.Sort()
            Return criticalElevations.ToArray
        End Function

        ''' <summary>
        ''' Selects a smoothing weight from the round number and IsRankine: round 1, round 2 and
        ''' every later round each use their own pair of GetDouble values. It then smooths every
        ''' soil run of at least three elements. The runs are recomputed each round, so soil-index
        ''' boundaries set the smoothing limits throughout.
        ''' </summary>
        Private Sub ApplyMyCFSLayerAwareSmoothing(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver,
                                                                      ByRef currentProfile As Integer,
                                                                      ByRef currentWallTop As Integer,
                                                                      ByRef currentWallBottom As Integer,
                                                                      ByRef IsRankine As Boolean, ByRef iteration As Integer,
                                                                      ByRef allMyCFSElevations() As Double)

            Dim soilLayerRanges As New List(Of Integer())
            IdentifySoilIndexRanges(ErrNo, wprof, currentProfile, currentWallTop,
                                                             currentWallBottom, soilLayerRanges)

            Dim CFSWeight As Double
            Select Case iteration
                Case 1
                    CFSWeight = If(IsRankine, BinaryResources.GetDouble(5), BinaryResources.GetDouble(22))
                Case 2
                    CFSWeight = If(IsRankine, BinaryResources.GetDouble(82), BinaryResources.GetDouble(5))
                Case Else
                    CFSWeight = If(IsRankine, BinaryResources.GetDouble(16), BinaryResources.GetDouble(82))
            End Select

            For Each layerRange In soilLayerRanges
                Dim layerStart As Integer = layerRange(0)
                Dim layerEnd As Integer = layerRange(1)

                Dim layerHeight As Integer = layerEnd - layerStart + 1
                ' Runs of one or two elements have no interior point to smooth and are left
                ' unchanged.
                If layerHeight >= 3 Then
                    ApplyLayerAwareMyCFSSmoothing(ErrNo, wprof, currentProfile, layerStart,
                                                                        layerEnd, CFSWeight, allMyCFSElevations)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Smooths one soil run in four passes over local arrays and then writes the result to R
        ''' and q on both sides. The passes are a weighted neighbour blend, a bottom-up cap against
        ''' the element below, a floor taken from the solver's reference pressures, and the
        ''' write-back. The run must hold at least three elements, and allMyCFSElevations must hold
        ''' at least one value.
        ''' </summary>
        Private Sub ApplyLayerAwareMyCFSSmoothing(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver,
                                                                         ByRef currentProfile As Integer,
                                                                         ByRef soilLayerStart As Integer,
                                                                         ByRef soilLayerEnd As Integer,
                                                                         ByRef CFSWeight As Double,
                                                                         ByRef allMyCFSElevations() As Double)

            Dim numPts As Integer = soilLayerEnd - soilLayerStart + 1
            Dim myCFSOfInitialStress(numPts - 1) As Double
            Dim smoothedValues(numPts - 1) As Double
            Dim soilIndices(numPts - 1) As Integer

            For iPoint As Integer = soilLayerStart To soilLayerEnd
                Dim localIndex As Integer = iPoint - soilLayerStart

                Select Case currentProfile
                    Case -1
                        soilIndices(localIndex) = wprof.ActiveSpringsA(iPoint).SoilIndex(ErrNo)
                    Case 1
                        soilIndices(localIndex) = wprof.PassiveSpringsA(iPoint).SoilIndex(ErrNo)
                End Select

                ' The run's first element takes its B side and its last element takes its A side.
                ' Interior elements take the sum of both sides divided by GetDouble(11).
                Select Case currentProfile
                    Case -1
                        If iPoint = soilLayerStart Then
                            myCFSOfInitialStress(localIndex) = wprof.ActiveSpringsB(iPoint).R(ErrNo)
                        ElseIf iPoint = soilLayerEnd Then
                            myCFSOfInitialStress(localIndex) = wprof.ActiveSpringsA(iPoint).R(ErrNo)
                        Else
                            myCFSOfInitialStress(localIndex) = (wprof.ActiveSpringsA(iPoint).R(ErrNo) + wprof.ActiveSpringsB(iPoint).R(ErrNo)) / BinaryResources.GetDouble(11)
                        End If
                    Case 1
                        If iPoint = soilLayerStart Then
                            myCFSOfInitialStress(localIndex) = wprof.PassiveSpringsB(iPoint).R(ErrNo)
                        ElseIf iPoint = soilLayerEnd Then
                            myCFSOfInitialStress(localIndex) = wprof.PassiveSpringsA(iPoint).R(ErrNo)
                        Else
                            myCFSOfInitialStress(localIndex) = (wprof.PassiveSpringsA(iPoint).R(ErrNo) + wprof.PassiveSpringsB(iPoint).R(ErrNo)) / BinaryResources.GetDouble(11)
                        End If
                End Select
            Next iPoint


            Array.Copy(myCFSOfInitialStress, smoothedValues, numPts)

            ' Every blend reads from the untouched initial array, so a point's result does not
            ' depend on neighbours already smoothed in this pass. Only points whose two neighbours
            ' share their soil index are blended.
            For iPoint As Integer = 1 To numPts - 2
                If soilIndices(iPoint - 1) = soilIndices(iPoint) AndAlso soilIndices(iPoint) = soilIndices(iPoint + 1) Then
                    smoothedValues(iPoint) = (BinaryResources.GetDouble(9) - CFSWeight) * myCFSOfInitialStress(iPoint) + CFSWeight * BinaryResources.GetDouble(17) *
                                            (myCFSOfInitialStress(iPoint - 1) + myCFSOfInitialStress(iPoint + 1))
                End If
            Next iPoint

            ' The names are reversed compared with their values. The first is the highest
            ' candidate elevation plus GetDouble(17), the second the lowest minus GetDouble(17),
            ' and together they bound the band tested below.
            Dim localMinCFSElevation As Double = allMyCFSElevations(allMyCFSElevations.Length - 1) + BinaryResources.GetDouble(17)
            Dim localMaxCFSElevation As Double = allMyCFSElevations(0) - BinaryResources.GetDouble(17)

            ' Runs from the second-to-last point up to the top. Each point is compared with the
            ' point below it, which this pass may already have capped, so a cap can carry upward
            ' through the run.
            For iPoint As Integer = numPts - 2 To 0 Step -1
                Dim elemIndex As Integer = soilLayerStart + iPoint
                Dim currentElevation As Double = wprof.RES.EL(elemIndex)

                Dim shouldApplyMaxConstrain As Boolean = currentElevation <= localMinCFSElevation And currentElevation >= localMaxCFSElevation
                Dim thisAndLowerInSameLayer As Boolean = soilIndices(iPoint) = soilIndices(iPoint + 1)


                ' Inside the band, a value above the value below it is replaced by that lower
                ' value times GetDouble(685).
                If shouldApplyMaxConstrain And thisAndLowerInSameLayer Then
                    If smoothedValues(iPoint) > smoothedValues(iPoint + 1) Then
                        smoothedValues(iPoint) = smoothedValues(iPoint + 1) * BinaryResources.GetDouble(685)
                    End If
                ElseIf Not (shouldApplyMaxConstrain And Not thisAndLowerInSameLayer) AndAlso Not shouldApplyMaxConstrain And thisAndLowerInSameLayer Then
                    If smoothedValues(iPoint) > smoothedValues(iPoint + 1) * BinaryResources.GetDouble(50) Then
                        Dim tmpLayerCap As Double = smoothedValues(iPoint + 1) * BinaryResources.GetDouble(502)
                        Dim weightTmp As Double = BinaryResources.GetDouble(82)
                        smoothedValues(iPoint) = weightTmp * tmpLayerCap + (BinaryResources.GetDouble(9) - weightTmp) * smoothedValues(iPoint)
                    End If
                End If

            Next iPoint


            ' Sets a lower limit per element from the active side's AtRestV or the passive side's
            ' ResultsRa. The band and the region outside it use different factor and offset pairs.
            ' For any other profile, originalStress stays at its default.
            For iPoint As Integer = 0 To numPts - 1
                Dim elemIndex As Integer = soilLayerStart + iPoint
                Dim currentElevation As Double = wprof.RES.EL(elemIndex)
                Dim originalStress As Double
                Select Case currentProfile
                    Case -1
                        originalStress = wprof.AtRestV(elemIndex, ErrNo)
                    Case 1
                        originalStress = wprof.ResultsRa(elemIndex, ErrNo)
                End Select

                Dim fSn1 As Double

                If currentElevation <= localMinCFSElevation And currentElevation >= localMaxCFSElevation Then
                    fSn1 = BinaryResources.GetDouble(315) * originalStress + BinaryResources.GetDouble(99)
                Else
                    fSn1 = BinaryResources.GetDouble(11) * originalStress + BinaryResources.GetDouble(98)
                End If
                smoothedValues(iPoint) = Math.Max(smoothedValues(iPoint), fSn1)
            Next iPoint


            For iPoint As Integer = soilLayerStart To soilLayerEnd
                Dim localIndex As Integer = iPoint - soilLayerStart
                Dim smoothStress As Double = smoothedValues(localIndex)

                Select Case currentProfile
                    Case -1
                        wprof.ActiveSpringsA(iPoint).R(ErrNo) = smoothStress
                        wprof.ActiveSpringsB(iPoint).R(ErrNo) = smoothStress
                        wprof.ActiveSpringsA(iPoint).q(ErrNo) = smoothStress
                        wprof.ActiveSpringsB(iPoint).q(ErrNo) = smoothStress
                    Case 1
                        wprof.PassiveSpringsA(iPoint).R(ErrNo) = smoothStress
                        wprof.PassiveSpringsB(iPoint).R(ErrNo) = smoothStress
                        wprof.PassiveSpringsA(iPoint).q(ErrNo) = smoothStress
                        wprof.PassiveSpringsB(iPoint).q(ErrNo) = smoothStress
                End Select
            Next iPoint
        End Sub

        ''' <summary>
        ''' Sums the A-side R values down the element range as trapezoid-like strips. Each strip
        ''' adds GetDouble(17) times the sum of its two end stresses times the drop in elevation.
        ''' For example, elevations 10 and 8 give a deltaH of 2. The B sides are never read, and a
        ''' range of one element adds nothing.
        ''' </summary>
        Private Function CalculateWallThrust(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver,
                                                 ByRef currentProfile As Integer,
                                                 ByRef iStart As Integer, ByRef iEnd As Integer) As Double
            Dim thrust As Double = BinaryResources.GetDouble(8)
            For iElem As Integer = iStart To iEnd - 1
                Dim stress1 As Double
                Dim stress2 As Double

                Dim deltaH As Double = wprof.RES.EL(iElem) - wprof.RES.EL(iElem + 1)

                Select Case currentProfile
                    Case -1
                        stress1 = wprof.ActiveSpringsA(iElem).R(ErrNo)
                        stress2 = wprof.ActiveSpringsA(iElem + 1).R(ErrNo)
                    Case 1
                        stress1 = wprof.PassiveSpringsA(iElem).R(ErrNo)
                        stress2 = wprof.PassiveSpringsA(iElem + 1).R(ErrNo)
                End Select

                thrust += BinaryResources.GetDouble(17) * (stress1 + stress2) * deltaH

            Next iElem
            Return thrust
        End Function

        ''' <summary>
        ''' Multiplies R and q on both A and B sides over the inclusive range. This keeps each
        ''' element's two sides in the same ratio, and it scales the thrust by exactly scaleFactor.
        ''' </summary>
        Private Sub ApplyThrustScaling(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver, ByRef currentProfile As Integer,
                                           ByRef iStart As Integer, ByRef iEnd As Integer, ByRef scaleFactor As Double)


            For iElem As Integer = iStart To iEnd
                Select Case currentProfile
                    Case -1
                        wprof.ActiveSpringsA(iElem).R(ErrNo) *= scaleFactor
                        wprof.ActiveSpringsB(iElem).R(ErrNo) *= scaleFactor
                        wprof.ActiveSpringsA(iElem).q(ErrNo) *= scaleFactor
                        wprof.ActiveSpringsB(iElem).q(ErrNo) *= scaleFactor
                    Case 1
                        wprof.PassiveSpringsA(iElem).R(ErrNo) *= scaleFactor
                        wprof.PassiveSpringsB(iElem).R(ErrNo) *= scaleFactor
                        wprof.PassiveSpringsA(iElem).q(ErrNo) *= scaleFactor
                        wprof.PassiveSpringsB(iElem).q(ErrNo) *= scaleFactor
                End Select
            Next iElem
        End Sub

        ''' <summary>
        ''' Average relative spike size along the A-side R profile. Only strict local peaks or
        ''' troughs add to the total, each as its distance from the average of its neighbours (sum
        ''' divided by GetDouble(11)) divided by that average. Every interior element still counts
        ''' in the divisor. Neighbour averages at or below GetDouble(8) are skipped.
        ''' </summary>
        Private Function MeasureOscillationLevel(ByRef wprof As WallAnalysis.WallSolver, ByRef currentProfile As Integer,
                                                         ByRef currentWallTop As Integer, ByRef currentWallBottom As Integer,
                                                         ByRef ErrNo As Integer) As Double
            Dim totalOscillation As Double = BinaryResources.GetDouble(8)
            Dim validPoints As Integer = 0

            For iElem As Integer = currentWallTop + 1 To currentWallBottom - 1
                Dim sigma1, sigma2, sigma3 As Double

                Select Case currentProfile
                    Case -1
                        sigma1 = wprof.ActiveSpringsA(iElem - 1).R(ErrNo)
                        sigma2 = wprof.ActiveSpringsA(iElem).R(ErrNo)
                        sigma3 = wprof.ActiveSpringsA(iElem + 1).R(ErrNo)
                    Case 1
                        sigma1 = wprof.PassiveSpringsA(iElem - 1).R(ErrNo)
                        sigma2 = wprof.PassiveSpringsA(iElem).R(ErrNo)
                        sigma3 = wprof.PassiveSpringsA(iElem + 1).R(ErrNo)
                End Select

                If (sigma2 > sigma1 And sigma2 > sigma3) Or (sigma2 < sigma1 And sigma2 < sigma3) Then
                    Dim expectedSigma As Double = (sigma1 + sigma3) / BinaryResources.GetDouble(11)
                    If expectedSigma > BinaryResources.GetDouble(8) Then
                        totalOscillation += Math.Abs(sigma2 - expectedSigma) / expectedSigma
                    End If
                End If

                validPoints += 1
            Next iElem

            ' With fewer than three elements in the range there are no interior points, and
            ' GetDouble(8) is returned instead of dividing.
            If validPoints <= 0 Then Return BinaryResources.GetDouble(8)

            Return totalOscillation / validPoints
        End Function

        ''' <summary>
        ''' Splits the range into runs of equal SoilIndex on the A springs, walking from the bottom
        ''' up, and appends an inclusive {start, end} pair for each run. For example, bottom 5, top
        ''' 0 and indices 1,1,2,2,2,3 give {5,5}, {2,4}, {0,1} in that order. The list is appended
        ''' to, not cleared, so callers pass a fresh one.
        ''' </summary>
        Private Sub IdentifySoilIndexRanges(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver,
                                                ByRef currentProfile As Integer, ByRef currentWallTop As Integer,
                                                ByRef currentWallBottom As Integer, ByRef newThrustLimit As List(Of Integer()))

            Dim currentRangeStart As Integer = currentWallBottom

            Dim currentIndex As Integer
            Select Case currentProfile
                Case -1
                    currentIndex = wprof.ActiveSpringsA(currentWallBottom).SoilIndex(ErrNo)
                Case 1
                    currentIndex = wprof.PassiveSpringsA(currentWallBottom).SoilIndex(ErrNo)
            End Select

            For iElem As Integer = currentWallBottom - 1 To currentWallTop Step -1
                Dim elementIndex As Integer
                Select Case currentProfile
                    Case -1
                        elementIndex = wprof.ActiveSpringsA(iElem).SoilIndex(ErrNo)
                    Case 1
                        elementIndex = wprof.PassiveSpringsA(iElem).SoilIndex(ErrNo)
                End Select

                ' A change at iElem closes the run below, which starts at iElem+1, and starts a
                ' new run whose lowest element is iElem.
                If elementIndex <> currentIndex Then
                    newThrustLimit.Add({iElem + 1, currentRangeStart})
                    currentRangeStart = iElem
                    currentIndex = elementIndex
                End If
            Next iElem
            ' The last run always reaches the top index, so every element in the range falls into
            ' exactly one pair.
            newThrustLimit.Add({currentWallTop, currentRangeStart})
        End Sub

        ''' <summary>
        ''' Blends a stress profile with a monotonic version of it over one element range. The
        ''' result is clamped between GetDouble(8) and a per-element cap qCA, then written to R and
        ''' q on both sides. The monotonic values come from the stressDensityFactors array after it
        ''' is passed to ApplyMonotonicSmoothingWithinLayer together with the stresses, caps and
        ''' layer indices.
        ''' </summary>
        Private Sub ApplyPolynomialTrendline(ByRef ErrNo As Integer, ByRef wprof As WallAnalysis.WallSolver,
                                                         ByRef currentProfile As Integer, ByRef rangeStart As Integer,
                                                         ByRef rangeEnd As Integer, ByRef IsRankine As Boolean)
            Dim numPts As Integer = rangeEnd - rangeStart + 1
            Dim allHeights(numPts - 1) As Double
            Dim allMyCFSStresses(numPts - 1) As Double
            Dim stressDensityFactors(numPts - 1) As Double
            Dim ICPGs(numPts - 1) As Double
            Dim layerIndices(numPts - 1) As Integer


            For iElem As Integer = rangeStart To rangeEnd
                Dim localIndex As Integer = iElem - rangeStart
                allHeights(localIndex) = wprof.RES.EL(iElem)

                Select Case currentProfile
                    Case -1
                        layerIndices(localIndex) = wprof.ActiveSpringsA(iElem).SoilIndex(ErrNo)
                        ICPGs(localIndex) = wprof.AtRestV(iElem, ErrNo)

                        ' The range's first element takes its B side and its last element takes
                        ' its A side. Interior elements take the sum of both sides divided by
                        ' GetDouble(11).
                        If iElem = rangeStart Then
                            allMyCFSStresses(localIndex) = wprof.ActiveSpringsB(iElem).R(ErrNo)
                        ElseIf iElem = rangeEnd Then
                            allMyCFSStresses(localIndex) = wprof.ActiveSpringsA(iElem).R(ErrNo)
                        Else
                            allMyCFSStresses(localIndex) = (wprof.ActiveSpringsA(iElem).R(ErrNo) + wprof.ActiveSpringsB(iElem).R(ErrNo)) / BinaryResources.GetDouble(11)
                        End If
                    Case 1
                        layerIndices(localIndex) = wprof.PassiveSpringsA(iElem).SoilIndex(ErrNo)
                        ICPGs(localIndex) = wprof.ResultsRa(iElem, ErrNo)

                        If iElem = rangeStart Then
                            allMyCFSStresses(localIndex) = wprof.PassiveSpringsB(iElem).R(ErrNo)
                        ElseIf iElem = rangeEnd Then
                            allMyCFSStresses(localIndex) = wprof.PassiveSpringsA(iElem).R(ErrNo)
                        Else
                            allMyCFSStresses(localIndex) = (wprof.PassiveSpringsA(iElem).R(ErrNo) + wprof.PassiveSpringsB(iElem).R(ErrNo)) / BinaryResources.GetDouble(11)
                        End If
                End Select
            Next iElem


            Dim qCA(numPts - 1) As Double
            For iPt As Integer = 0 To numPts - 1
                Dim int_fac As Double = BinaryResources.GetDouble(43)
                Dim Ka As Double = BinaryResources.GetDouble(93)
                Dim Ka_weight As Double = BinaryResources.GetDouble(663)
                ' qV and qH are each a linear function of the element's reference pressure from
                ' AtRestV or ResultsRa. They use separate coefficients from BinaryResources.
                Dim qV As Double = int_fac * ICPGs(iPt) + Ka_weight * BinaryResources.GetDouble(2)
                Dim qH As Double = Ka * ICPGs(iPt) + Ka_weight * BinaryResources.GetDouble(4)

                Dim qCA_raw As Double = allMyCFSStresses(iPt) * BinaryResources.GetDouble(11)
                ' The raw value is first cut down to qH and then raised to qV. If qV exceeds qH,
                ' qV wins, so the cap is never below qV.
                qCA(iPt) = Math.Max(qV, Math.Min(qH, qCA_raw))
            Next iPt

            ApplyMonotonicSmoothingWithinLayer(allMyCFSStresses, stressDensityFactors, qCA, layerIndices)

            Dim myCFSWeight As Double
            ' IsRankine changes only the share of the stored stress in the blend; the rest of the
            ' weight comes from GetDouble(9) minus that share.
            If IsRankine Then
                myCFSWeight = BinaryResources.GetDouble(17)
            Else
                myCFSWeight = BinaryResources.GetDouble(5)
            End If
            For iElem As Integer = rangeStart To rangeEnd
                Dim localIndex As Integer = iElem - rangeStart
                Dim polynomialValue As Double = allMyCFSStresses(localIndex)
                Dim monotonicValue As Double = stressDensityFactors(localIndex)

                Dim finalSniPrime As Double = myCFSWeight * polynomialValue + (BinaryResources.GetDouble(9) - myCFSWeight) * monotonicValue
                finalSniPrime = Math.Max(BinaryResources.GetDouble(8), Math.Min(finalSniPrime, qCA(localIndex)))

                Select Case currentProfile
                    Case -1
                        wprof.ActiveSpringsA(iElem).R(ErrNo) = finalSniPrime
                        wprof.ActiveSpringsB(iElem).R(ErrNo) = finalSniPrime
                        wprof.ActiveSpringsA(iElem).q(ErrNo) = finalSniPrime
                        wprof.ActiveSpringsB(iElem).q(ErrNo) = finalSniPrime
                    Case 1
                        wprof.PassiveSpringsA(iElem).R(ErrNo) = finalSniPrime
                        wprof.PassiveSpringsB(iElem).R(ErrNo) = finalSniPrime
                        wprof.PassiveSpringsA(iElem).q(ErrNo) = finalSniPrime
                        wprof.PassiveSpringsB(iElem).q(ErrNo) = finalSniPrime
                End Select
            Next iElem
        End Sub

    End Class
End Module
