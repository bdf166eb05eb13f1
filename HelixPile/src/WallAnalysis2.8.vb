Partial Module WallAnalysis2

    Partial Public Class ActiveSurfaceAnalyzer
        Inherits SlopeStability2.SlopeAnalysis

        ''' <summary>
        ''' Picks one index from 0 to index inclusive by roulette-wheel selection, so successCounts
        ''' and useCounts must each hold at least index+1 entries. A point used more than five times
        ''' weighs 1 plus its success rate, which puts its weight between 1 and 2. A point used five
        ''' times or fewer weighs exactly 1, so every point can still be drawn. If the cumulative
        ''' walk returns nothing, the last line falls back to CInt(Rnd() * index), a rounded draw in
        ''' the same range.
        ''' </summary>
        Private Function SelectPointBasedOnSuccess(ByRef successCounts As Integer(),
                                     ByRef useCounts As Integer(), index As Integer) As Integer
            ' Calculate weights based on success rates
            Dim totalWeight As Double = 0
            ' Declaring weights(index) gives index+1 slots, one for each value the two inclusive
            ' loops visit.
            Dim weights(index) As Double

            For i As Integer = 0 To index
                ' The cutoff is strict: a point with exactly 5 uses still gets the flat weight of
                ' 1, and only its sixth use brings its success rate into play.
                If useCounts(i) > 5 Then
                    ' This runs only when useCounts(i) is above 5, so the divisor is never zero
                    ' here. Example: 8 successes in 10 uses gives 0.8.
                    Dim successRate As Double = CDbl(successCounts(i)) / CDbl(useCounts(i))
                    ' The weight range is 1 to 2, so a point that always succeeds is at most twice
                    ' as likely to be drawn as an untried one. The 0.8 rate from the example above
                    ' becomes 1.8.
                    weights(i) = successRate + 1 ' Adding 1 to ensure minimum weight
                Else
                    weights(i) = 1 ' Minimum weight for rarely used points
                End If
                ' The running total sets the span of the random threshold. Example: weights 1.8
                ' and 1 give a total of 2.8.
                totalWeight += weights(i)
            Next

            ' Select point based on weighted probability
            Dim threshold As Double = Rnd() * totalWeight
            ' The threshold, Rnd() * totalWeight, lies in [0, totalWeight), and the walk below
            ' returns the first index whose cumulative edge reaches it. With weights 1.8 and 1, a
            ' threshold of 1.2 returns 0, while 2.1 passes 1.8 and returns 1.
            Dim cumulativeWeight As Double = 0
            For i As Integer = 0 To index
                cumulativeWeight += weights(i)
                ' Using <= means a threshold exactly on a boundary picks the lower index.
                If threshold <= cumulativeWeight Then
                    SelectPointBasedOnSuccess = i
                    Exit Function
                End If
            Next

            ' Fallback in case of any issue (should not happen)
            SelectPointBasedOnSuccess = CInt(Rnd() * index)
        End Function

        ''' <summary>
        ''' Prepares the search settings for an active-force simulated annealing run on one grid
        ''' line, then hands everything to AnalyzeActiveSurfaceSimulatedAnnealingAdaptive. It
        ''' overwrites the instance fields BestForce and SearchLimits and the status flags, so it
        ''' resets what any earlier run on this instance left there.
        ''' </summary>
        Public Sub AnalyzeActiveSurfaceSimulatedAnnealing(ByRef gridLine As Integer,
                                  ByRef gx As SummaryTableBuilder.DesignSection,
                                  ByRef MyGrainSize As BoringHelpers.Boring,
                                  ByRef AllBoreholes As List(Of EarthPressure.SoilLayer2),
                                  ByRef PassiveScreenSurface As SlopeStability2.SlopeAnalysis,
                                  ByRef ResultsTextBox As TextBox,
                                  ByRef Owner As HelixPile.FormMainNew,
                                  ByRef Fs_a As Boolean,
                                  ByRef Fs_T As Boolean,
                                  ByRef Fs_st As Boolean,
                                  includeId As Boolean,
                                  ByRef lockImage As FileUtilities.LogFile,
                                  ByRef ForceWideOpen As Boolean,
                                  ByRef LogFile As CountryLookup.ProjectModel,
                                  ByRef FoSType As Integer)

            ' StatusText and IsComplete are set first so observers see the run as started; nothing
            ' in this method sets IsComplete back to True.
            Me.StatusText = "Simulated Annealing – Active Force (Adaptive)"
            Me.IsComplete = False

            ' BestForce starts at zero for this run.
            BestForce = 0
            Dim TempUserCode As New SoilCodeDefaults.SoilCodeSet

            ' TempUserCode is reset to defaults and then filled by gx for this grid line from the
            ' section's current soil code. SoilCode itself is also passed on to the adaptive
            ' routine.
            SoilCodeDefaults.Reset_SoilCode(TempUserCode)
            Dim SoilCode = gx.Return_CurrentUserSoilCode
            gx.Return_TempUserCode(gridLine, SoilCode, TempUserCode)
            ' The search settings start from the section's first support. The step increments,
            ' point count, DeltaX cap and iteration cap are then overwritten below, before the
            ' side-specific x-ranges are set.
            SearchLimits = gx.Supports(0)

            SearchLimits.AUTO_DXi = AutoIncrement
            SearchLimits.AUTO_DYi = AutoIncrement
            SearchLimits.AUTO_nP = IterationCount

            ' A positive CognitiveWeight acts only as an upper cap on DeltaX. Zero or a negative
            ' value leaves DeltaX as the support defined it. Example: DeltaX 2.0 and
            ' CognitiveWeight 0.5 give 0.5, while CognitiveWeight 3.0 keeps 2.0.
            If CognitiveWeight > 0 Then
                SearchLimits.DeltaX = Math.Min(SearchLimits.DeltaX, CognitiveWeight)
            End If

            ' The iteration cap comes from the shared resource table, not from IterationCount,
            ' which sets AUTO_nP instead.
            SearchLimits.AUTO_MaxIter = BinaryResources.GetInt(1381)

            'out of the screen constraint 3D
            SetOutOfPlane3Dlimits(gridLine, gx.Walls(0).MyWall, gx, SearchLimits, LogFile)

            ' Local copies of BottomElevation and CenterY are what the adaptive routine receives.
            Dim tempy = BottomElevation
            Dim tempx = CenterY
            Dim GroundX As Double(), GroundY As Double()
            ' GroundX and GroundY are declared unassigned just above and are filled through ByRef
            ' by SetGroundSurfaceArray. They must hold the ground profile before the hand-off uses
            ' them.
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(gridLine, gx, GroundX, GroundY, True)
            ' DR_Side decides which end of the slip surface is searched. At zero or below, the
            ' left end ranges over BaseDistance to EndPosition and the right end is pinned at
            ' ReferencePoint.X by giving it equal min and max; a positive value mirrors this.
            ' Example: DR_Side = -1, BaseDistance 0, EndPosition 20, ReferencePoint.X 25 gives a
            ' left range of 0 to 20 and a right end fixed at 25.
            If DR_Side <= 0 Then
                'FACE ON RIGHT, EXTEND LEFT
                SearchLimits.AUTO_XLmin = BaseDistance
                SearchLimits.AUTO_XLmax = EndPosition
                SearchLimits.AUTO_XRmax = ReferencePoint.X
                SearchLimits.AUTO_XRmin = ReferencePoint.X
            Else
                'face on left, extend right
                SearchLimits.AUTO_XLmax = ReferencePoint.X
                SearchLimits.AUTO_XLmin = ReferencePoint.X
                SearchLimits.AUTO_XRmin = BaseDistance
                SearchLimits.AUTO_XRmax = EndPosition
            End If

            ' Hands off the ground arrays, the per-line soil code and the adjusted SearchLimits.
            ' The flags Fs_a, Fs_T, Fs_st, includeId and the rest pass through unchanged.
            AnalyzeActiveSurfaceSimulatedAnnealingAdaptive(gridLine, gx, TempUserCode, MyGrainSize, AllBoreholes, PassiveScreenSurface, ResultsTextBox, SoilCode,
               GroundX, GroundY, False, tempy, tempx, Owner, Fs_a, Fs_T, Fs_st, includeId, lockImage, ForceWideOpen, LogFile, FoSType)
        End Sub

        ''' <summary>
        ''' Does the same preparation as the active annealing entry with three differences. The side
        ''' comes from the integer Fs_st, not DR_Side. DR_Side and SideIndex are then derived from
        ''' Fs_st. SearchLimits is flagged AUTO_Use with Type 1 before
        ''' AnalyzePassiveSurfaceSimulatedAnnealingAdaptive runs.
        ''' </summary>
        Public Sub AnalyzePassiveSurfaceSimulatedAnnealing(ByRef gridLine As Integer,
                                   ByRef gx As SummaryTableBuilder.DesignSection,
                                   ByRef MyGrainSize As BoringHelpers.Boring,
                                   ByRef AllBoreholes As List(Of EarthPressure.SoilLayer2),
                                   ByRef PassiveScreenSurface As SlopeStability2.SlopeAnalysis,
                                   ByRef ResultsTextBox As TextBox,
                                   ByRef Owner As HelixPile.FormMainNew,
                                   ByRef Fs_a As Boolean,
                                   ByRef Fs_T As Boolean,
                                   ByRef Fs_st As Integer,
                                   ByRef includeId As Boolean,
                                   includeNails As Boolean,
                                   ByRef lockImage As FileUtilities.LogFile,
                                   ByRef ForceWideOpen As Boolean,
                                   ByRef LogFile As CountryLookup.ProjectModel,
                                   ByRef FoSType As Integer)
            ' The status text is set before any work so observers can tell which search is
            ' running.
            Me.StatusText = "Simulated Annealing – Passive Force (Adaptive)"

            Me.IsComplete = False
            ' BestForce is reset so the previous run's value cannot be taken as the starting best.
            BestForce = 0
            Dim TempUserCode As New SoilCodeDefaults.SoilCodeSet

            SoilCodeDefaults.Reset_SoilCode(TempUserCode)
            Dim SoilCode = gx.Return_CurrentUserSoilCode
            gx.Return_TempUserCode(gridLine, SoilCode, TempUserCode)
            SearchLimits = gx.Supports(0)

            SearchLimits.AUTO_DXi = AutoIncrement
            SearchLimits.AUTO_DYi = AutoIncrement
            SearchLimits.AUTO_nP = IterationCount

            If CognitiveWeight > 0 Then
                SearchLimits.DeltaX = Math.Min(SearchLimits.DeltaX, CognitiveWeight)
            End If

            SearchLimits.AUTO_MaxIter = BinaryResources.GetInt(1381)

            'out of the screen constraint 3D
            SetOutOfPlane3Dlimits(gridLine, gx.Walls(0).MyWall, gx, SearchLimits, LogFile)

            Dim tempy = BottomElevation
            Dim tempx = CenterY
            Dim GroundX As Double(), GroundY As Double()

            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(gridLine, gx, GroundX, GroundY, True)

            ' Fs_st at zero or below searches the left end with the right pinned at
            ' ReferencePoint.X; a positive Fs_st searches the right end. Example: Fs_st = 1 pins
            ' the left end at ReferencePoint.X and lets the right end range from BaseDistance to
            ' EndPosition.
            If Fs_st <= 0 Then
                'FACE ON RIGHT, EXTEND LEFT
                SearchLimits.AUTO_XLmin = BaseDistance
                SearchLimits.AUTO_XLmax = EndPosition
                SearchLimits.AUTO_XRmax = ReferencePoint.X
                SearchLimits.AUTO_XRmin = ReferencePoint.X
            Else
                'face on left, extend right
                SearchLimits.AUTO_XLmax = ReferencePoint.X
                SearchLimits.AUTO_XLmin = ReferencePoint.X
                SearchLimits.AUTO_XRmin = BaseDistance
                SearchLimits.AUTO_XRmax = EndPosition
            End If

            ' AUTO_Use and Type are set only by the passive entries, and only after the x-ranges
            ' are fixed.
            SearchLimits.AUTO_Use = True
            SearchLimits.Type = 1

            ' DR_Side becomes the negation of Fs_st, while SideIndex keeps Fs_st's sign. Example:
            ' Fs_st = 1 gives DR_Side = -1 and SideIndex = 1. SideIndex above 0 is what makes
            ' AnalyzePassiveSurfacePSOEnhanced use the constrained best.
            DR_Side = -Fs_st
            Me.SideIndex = Fs_st

            ' The passive adaptive routine receives includeId and includeNails in place of the
            ' Fs_st flag that the active routine gets.
            AnalyzePassiveSurfaceSimulatedAnnealingAdaptive(
                gridLine, gx, TempUserCode, MyGrainSize, AllBoreholes, PassiveScreenSurface, ResultsTextBox, SoilCode,
                GroundX, GroundY, False, tempy, tempx, Owner, Fs_a, Fs_T,
                includeId, includeNails,
                lockImage, ForceWideOpen, LogFile, FoSType)
        End Sub

        'AUTO ACTIVE FORCE EVALUATION METHODS
        Private Function EvaluateActiveForce(gridLine As Integer, ByRef gx As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyGrainSize As BoringHelpers.Boring,
        ByRef AllBoreholes As List(Of EarthPressure.SoilLayer2), ByRef ActiveScreenSurface As SlopeStability2.SlopeSearchSettings, ByRef Surf As SurfaceLineModule.SurfaceLine,
        ByVal StPt As Integer, ByVal EndPt As Integer, ByRef x As Double(), ByRef y As Double(),
        IsLimitedRotationLine As Boolean,
        AxialForceFromP As Double,
        MyResistanceFromP As Double,
        IncludeOptimalLength As Boolean,
        IncludeMinFoSLogic As Boolean,
        AxialForceFromT As Double,
        PWater_BehindRaftFailureSurface As Boolean,
        ResistanceFromT As Double,
        ByRef LogFile As CountryLookup.ProjectModel) As Double

            ' Any exception from the force calculation is turned into a fixed resource value
            ' instead of propagating, so one bad trial surface does not abort a search loop.
            Try

                ' FoundRegionNode and Centx only receive outputs from the callee, and their values
                ' are dropped when this function returns.
                Dim FoundRegionNode As SlopeStability2.SlipPoint
                Dim Centx As Double = 0

                ' The second argument True selects the active-force case. The literal arguments
                ' are the same for every trial, while the 3D and correction settings come from the
                ' instance fields Is3D, Width3D, ApplyCorrection, CenterRadius and
                ' IncludeNailsInRes.
                EvaluateActiveForce = CustomSurface_HorizontalForce(
                    IncludeMinFoSLogic,
                    True,
                    AxialForceFromT, gridLine, gx, tempUserCode, MyGrainSize,
                    AllBoreholes, ActiveScreenSurface, FoundRegionNode, Centx,
                    StPt, EndPt, x, y, gx.UseCustomLineMode,
                    Surf, IsLimitedRotationLine, AxialForceFromP, MyResistanceFromP, IncludeOptimalLength,
                    False, False, 0, 0, 0, PWater_BehindRaftFailureSurface, True,
                    Is3D, Width3D, Me.ApplyCorrection, Me.CenterRadius, ResistanceFromT, IncludeNailsInRes, LogFile)

            Catch ex As Exception
                ' EvaluatePassiveForce uses the same fallback value, so both directions report a
                ' failed evaluation identically.
                EvaluateActiveForce = BinaryResources.GetDouble(678)
            End Try

        End Function

        'AUTO PASSIVE FORCE EVALUATION METHODS
        Private Function EvaluatePassiveForce(gridLine As Integer, ByRef gx As SummaryTableBuilder.DesignSection,
            ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyGrainSize As BoringHelpers.Boring,
            ByRef AllBoreholes As List(Of EarthPressure.SoilLayer2),
            ByRef PassiveScreenSurface As SlopeStability2.SlopeSearchSettings, ByRef Surf As SurfaceLineModule.SurfaceLine,
            ByVal StPt As Integer, ByVal EndPt As Integer, ByRef x As Double(), ByRef y As Double(),
            IsLimitedRotationLine As Boolean,
            AxialForceFromP As Double,
            MyResistanceFromP As Double,
            IncludeOptimalLength As Boolean,
            IncludeMinFoSLogic As Boolean,
            AxialForceFromT As Double,
            PWater_BehindRaftFailureSurface As Boolean,
            ResistanceFromT As Double,
            ByRef LogFile As CountryLookup.ProjectModel) As Double

            ' Mirrors EvaluateActiveForce; the call differs only in passing False as the second
            ' argument, which selects the passive case.
            Try
                Dim FoundRegionNode As SlopeStability2.SlipPoint
                Dim Centx As Double = 0

                ' Besides the direction flag, everything else matches the active call, including
                ' the instance-level 3D settings.
                EvaluatePassiveForce = CustomSurface_HorizontalForce(
                    IncludeMinFoSLogic,
                    False,
                    AxialForceFromT, gridLine, gx, tempUserCode, MyGrainSize,
                    AllBoreholes, PassiveScreenSurface, FoundRegionNode, Centx,
                    StPt, EndPt, x, y, gx.UseCustomLineMode,
                    Surf, IsLimitedRotationLine, AxialForceFromP, MyResistanceFromP, IncludeOptimalLength,
                    False, False, 0, 0, 0, PWater_BehindRaftFailureSurface, True,
                    Is3D, Width3D, Me.ApplyCorrection, Me.CenterRadius, ResistanceFromT, IncludeNailsInRes, LogFile)

            Catch ex As Exception
                ' Exceptions become the same resource value as in the active evaluator.
                EvaluatePassiveForce = BinaryResources.GetDouble(678)
            End Try

        End Function

        ''' <summary>
        ''' Returns True once strictly more than CutoffMilliseconds have passed since StartTime on
        ''' the local clock. Example: a start 1500 ms ago with a cutoff of 1000 gives True, while
        ''' exactly 1000 ms gives False.
        ''' </summary>
        Private Function TimeFromStartExceedsLimit(StartTime As Date, CutoffMilliseconds As Integer) As Boolean
            TimeFromStartExceedsLimit = (Now - StartTime).TotalMilliseconds > CutoffMilliseconds
        End Function

        ''' <summary>
        ''' PSO entry for active force, with the same preparation as the active annealing entry.
        ''' Fs_st and includeId fill the Fs_st and Fs_S3d slots of AnalyzeActiveSurfacePSOEnhanced.
        ''' Fs_S3d reaches the pre-search as the flag that lets a stored stage surface seed the
        ''' search.
        ''' </summary>
        Public Sub AnalyzeActiveSurfacePSO(ByRef gridLine As Integer,
                      ByRef gX As SummaryTableBuilder.DesignSection,
                      ByRef MyGrainSize As BoringHelpers.Boring,
                      ByRef AllBoreholes As List(Of EarthPressure.SoilLayer2),
                      ByRef PassiveScreenSurface As SlopeStability2.SlopeAnalysis,
                      ByRef ResultsTextBox As TextBox,
                      ByRef Owner As HelixPile.FormMainNew,
                      ByRef Fs_a As Boolean,
                      ByRef Fs_T As Boolean,
                      ByRef Fs_st As Boolean,
                      includeId As Boolean,
                      ByRef lockImage As FileUtilities.LogFile, ByRef ForceWideOpen As Boolean, ByRef LogFile As CountryLookup.ProjectModel, ByRef FoSType As Integer)

            ' The status text names the PSO variant so observers can tell it apart from the
            ' annealing entries.
            Me.StatusText = "PSO – Active Force (Adaptive)"
            Me.IsComplete = False
            BestForce = 0
            Dim TempUserCode As New SoilCodeDefaults.SoilCodeSet


            SoilCodeDefaults.Reset_SoilCode(TempUserCode)
            Dim SoilCode = gX.Return_CurrentUserSoilCode
            gX.Return_TempUserCode(gridLine, SoilCode, TempUserCode)
            ' As in the annealing entries, SearchLimits is taken from the first support and then
            ' adjusted field by field.
            SearchLimits = gX.Supports(0)

            SearchLimits.AUTO_DXi = AutoIncrement
            SearchLimits.AUTO_DYi = AutoIncrement
            SearchLimits.AUTO_nP = IterationCount

            If CognitiveWeight > 0 Then
                SearchLimits.DeltaX = Math.Min(SearchLimits.DeltaX, CognitiveWeight)
            End If

            SearchLimits.AUTO_MaxIter = BinaryResources.GetInt(1381)

            'out of the screen constraint 3D
            SetOutOfPlane3Dlimits(gridLine, gX.Walls(0).MyWall, gX, SearchLimits, LogFile)

            Dim tempy = BottomElevation
            Dim tempx = CenterY
            Dim GroundX As Double(), GroundY As Double()

            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(gridLine, gX, GroundX, GroundY, True)

            ' Same side rule as the annealing entry: DR_Side at zero or below searches the left
            ' end, and above zero the right.
            If DR_Side <= 0 Then
                'FACE ON RIGHT, EXTEND LEFT
                SearchLimits.AUTO_XLmin = BaseDistance
                SearchLimits.AUTO_XLmax = EndPosition
                SearchLimits.AUTO_XRmax = ReferencePoint.X
                SearchLimits.AUTO_XRmin = ReferencePoint.X
            Else
                'face on left, extend right
                SearchLimits.AUTO_XLmax = ReferencePoint.X
                SearchLimits.AUTO_XLmin = ReferencePoint.X
                SearchLimits.AUTO_XRmin = BaseDistance
                SearchLimits.AUTO_XRmax = EndPosition
            End If
            ' Hand-off to the PSO driver below, which resets the swarm state before using
            ' SearchLimits.
            AnalyzeActiveSurfacePSOEnhanced(gridLine, gX, TempUserCode, MyGrainSize, AllBoreholes, PassiveScreenSurface, ResultsTextBox, SoilCode,
                GroundX, GroundY, False, tempy, tempx, Owner, Fs_a, Fs_T, Fs_st, includeId, lockImage, ForceWideOpen, LogFile, FoSType)
        End Sub

        ''' <summary>
        ''' PSO entry for passive force. It keeps the passive annealing rules: the side comes from
        ''' Fs_st, and AUTO_Use and Type 1 are set.
        ''' </summary>
        Public Sub AnalyzePassiveSurfacePSO(ByRef gridLine As Integer,
                       ByRef gX As SummaryTableBuilder.DesignSection,
                       ByRef MyGrainSize As BoringHelpers.Boring,
                       ByRef AllBoreholes As List(Of EarthPressure.SoilLayer2),
                       ByRef PassiveScreenSurface As SlopeStability2.SlopeAnalysis,
                       ByRef ResultsTextBox As TextBox,
                       ByRef Owner As HelixPile.FormMainNew,
                       ByRef Fs_a As Boolean,
                       ByRef Fs_T As Boolean,
                       ByRef Fs_st As Integer,
                       ByRef includeId As Boolean,
                       includeNails As Boolean,
                       ByRef lockImage As FileUtilities.LogFile, ByRef ForceWideOpen As Boolean, ByRef LogFile As CountryLookup.ProjectModel, ByRef FoSType As Integer)

            Me.StatusText = "PSO – Passive Force (Adaptive)"

            Me.IsComplete = False
            BestForce = 0
            Dim TempUserCode As New SoilCodeDefaults.SoilCodeSet

            SoilCodeDefaults.Reset_SoilCode(TempUserCode)
            Dim SoilCode = gX.Return_CurrentUserSoilCode
            gX.Return_TempUserCode(gridLine, SoilCode, TempUserCode)
            SearchLimits = gX.Supports(0)

            SearchLimits.AUTO_DXi = AutoIncrement
            SearchLimits.AUTO_DYi = AutoIncrement
            SearchLimits.AUTO_nP = IterationCount

            If CognitiveWeight > 0 Then
                SearchLimits.DeltaX = Math.Min(SearchLimits.DeltaX, CognitiveWeight)
            End If

            SearchLimits.AUTO_MaxIter = BinaryResources.GetInt(1381)

            'out of the screen constraint 3D
            SetOutOfPlane3Dlimits(gridLine, gX.Walls(0).MyWall, gX, SearchLimits, LogFile)

            Dim tempy = BottomElevation
            Dim tempx = CenterY
            Dim GroundX As Double(), GroundY As Double()

            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(gridLine, gX, GroundX, GroundY, True)

            ' Fs_st at zero or below searches the left end; above zero, the right end.
            If Fs_st <= 0 Then
                'FACE ON RIGHT, EXTEND LEFT
                SearchLimits.AUTO_XLmin = BaseDistance
                SearchLimits.AUTO_XLmax = EndPosition
                SearchLimits.AUTO_XRmax = ReferencePoint.X
                SearchLimits.AUTO_XRmin = ReferencePoint.X
            Else
                'face on left, extend right
                SearchLimits.AUTO_XLmax = ReferencePoint.X
                SearchLimits.AUTO_XLmin = ReferencePoint.X
                SearchLimits.AUTO_XRmin = BaseDistance
                SearchLimits.AUTO_XRmax = EndPosition
            End If

            ' These flags must be set after the x-ranges and before the hand-off, since the PSO
            ' driver reads SearchLimits directly.
            SearchLimits.AUTO_Use = True
            SearchLimits.Type = 1

            ' DR_Side is set to -Fs_st and SideIndex to Fs_st, exactly as in the passive annealing
            ' entry.
            DR_Side = -Fs_st
            Me.SideIndex = Fs_st

            AnalyzePassiveSurfacePSOEnhanced(gridLine, gX, TempUserCode, MyGrainSize, AllBoreholes, PassiveScreenSurface, ResultsTextBox, SoilCode,
                GroundX, GroundY, False, tempy, tempx, Owner, Fs_a, Fs_T, includeId, includeNails, lockImage, ForceWideOpen, LogFile, FoSType)

        End Sub

        ''' <summary>
        ''' Drives the active-force PSO. The steps are: reset the parameters, pre-search a single
        ''' seed surface, build and evaluate the swarm, run generations of move, evaluate, update
        ''' bests and statistics, refine locally, and finalize into PassiveScreenSurface. Errors are
        ''' reported to ResultsTextBox and not rethrown.
        ''' </summary>
        Public Sub AnalyzeActiveSurfacePSOEnhanced(ByRef gridLine As Integer,
                         ByRef section As SummaryTableBuilder.DesignSection,
                         ByRef TempUserCode As SoilCodeDefaults.SoilCodeSet,
                         ByRef MyGrainSize As BoringHelpers.Boring,
                         ByRef AllBoreholes As List(Of EarthPressure.SoilLayer2),
                         ByRef PassiveScreenSurface As SlopeStability2.SlopeAnalysis,
                         ByRef ResultsTextBox As TextBox,
                         ByRef SoilCode As Integer,
                         ByRef GroundX As Double(),
                         ByRef GroundY As Double(),
                         ByRef dxGeometry As Boolean,
                         ByRef Y_Bottom As Double,
                         ByRef Y_Top As Double,
                         ByRef Owner As HelixPile.FormMainNew,
                         ByRef Fs_a As Boolean,
                         ByRef Fs_T As Boolean,
                         ByRef Fs_st As Boolean,
                         ByRef Fs_S3d As Boolean,
                         ByRef lockImage As FileUtilities.LogFile, ByRef ForceWideOpen As Boolean, ByRef LogFile As CountryLookup.ProjectModel, ByRef FoSType As Integer)

            ' tstart is taken before initialization, so Elapsed covers the pre-search and the
            ' refinement as well as the main loop.
            Dim tstart As Date = Now
            Dim resultMessage As String
            Try
                ' This must run first: it resets the swarm settings and statistics, sets
                ' BestActiveForce to the starting GlobalBest and clears BestSurface. The seed
                ' below is then written after that reset.
                InitializeEarthPressurePSOParameters()
                resultMessage = "Commencing PSO Analysis for Grid Line " & gridLine & " ..."
                UnitConversions.Update_TXTbox(ResultsTextBox, resultMessage)

                'FIND BEST SINGLE CENTERLINE
                Dim bestSingleSurface As SurfaceLineModule.SurfaceLine = FindInitialActiveSurfaceForPSOEnhanced(gridLine, section, TempUserCode, MyGrainSize, AllBoreholes, SearchLimits, FoSType, SoilCode,
                                 GroundX, GroundY, dxGeometry, Y_Bottom, Y_Top, Fs_S3d, LogFile, ResultsTextBox)

                ' BestSurface gets a fresh SurfaceLine filled through Copy from the seed surface,
                ' and the seed's force becomes BestActiveForce.
                If bestSingleSurface IsNot Nothing Then
                    BestSurface = New SurfaceLineModule.SurfaceLine()
                    bestSingleSurface.Copy(bestSingleSurface, BestSurface)
                    BestActiveForce = EvaluateActiveForce(gridLine, section, TempUserCode, MyGrainSize, AllBoreholes, SearchLimits, bestSingleSurface,
                        FoSType, SoilCode, GroundX, GroundY, dxGeometry, Y_Bottom, Y_Top, Fs_st, (DR_Side > 0) = False, 0, True, BinaryResources.GetDouble(9) - RC_Side, LogFile)
                    resultMessage = "Initial Pre-Searched PSO Active Force=" & Math.Round(BestActiveForce, 4) & section.ProjectInfo.b
                    UnitConversions.Update_TXTbox(ResultsTextBox, resultMessage)
                End If
                ' The swarm is built around bestSingleSurface, which is Nothing when the
                ' pre-search found nothing. A False return ends the run before refinement,
                ' finalizing or timing are reported.
                If Not InitializeActiveForceSwarm(gridLine, section, TempUserCode, MyGrainSize, AllBoreholes, SearchLimits, FoSType, SoilCode, GroundX, GroundY, dxGeometry, Y_Bottom, Y_Top, Fs_st, lockImage, ForceWideOpen, LogFile, bestSingleSurface) Then
                    resultMessage = "Processing Halted for Grid Line: " & gridLine & " no active pressure surfaces generated"
                    UnitConversions.Update_TXTbox(ResultsTextBox, resultMessage)
                    Exit Sub
                End If

                resultMessage = "Processing Grid Line: " & gridLine & " (" & _swarmSettings.ParticleCount & " Members)"
                UnitConversions.Update_TXTbox(ResultsTextBox, resultMessage)

                ' The initial swarm is evaluated and the bests and statistics are set before the
                ' loop, so generation 1 starts with a global best.
                EvaluateActiveForceSwarm(gridLine, section, TempUserCode, MyGrainSize, AllBoreholes, SearchLimits, FoSType, SoilCode, GroundX, GroundY, dxGeometry, Y_Bottom, Y_Top, Fs_st, lockImage, ForceWideOpen, LogFile)
                UpdateActiveForceBestSolutions()
                CalculateActiveForcePSOStatistics()

                ' The loop runs at most TotalSteps generations; convergence can end it sooner.
                For generation As Integer = 1 To _swarmSettings.TotalSteps
                    SwarmStatistics3.Iteration = generation
                    ' Generation 1 does not move the particles, so it re-evaluates the initial
                    ' positions. From generation 2 on, each step is: move, evaluate, update bests,
                    ' then update statistics.
                    If generation > 1 Then
                        UpdateActiveForceSwarmVelocitiesAndPositionsConstrained(generation,
                        GroundX, GroundY, SearchLimits, section, gridLine, LogFile)
                    End If
                    EvaluateActiveForceSwarm(gridLine, section, TempUserCode, MyGrainSize, AllBoreholes, SearchLimits, FoSType, SoilCode, GroundX, GroundY, dxGeometry, Y_Bottom, Y_Top, Fs_st, lockImage, ForceWideOpen, LogFile)
                    UpdateActiveForceBestSolutions()
                    CalculateActiveForcePSOStatistics()
                    ' Progress is reported on generation 1 and on every 5th generation (1, 5, 10,
                    ' 15, ...).
                    If generation Mod 5 = 0 Or generation = 1 Then
                        resultMessage = "Generation " & generation & " of " & _swarmSettings.TotalSteps & " Best Fit = " & Math.Round(SwarmStatistics3.GlobalBest, 4) & section.ProjectInfo.b & " Average Fitness = " & Math.Round(SwarmStatistics3.MeanValue, 4) & section.ProjectInfo.b & " Population = " & SwarmStatistics3.ValidCount & " of " & _swarmSettings.ParticleCount
                        UnitConversions.Update_TXTbox(ResultsTextBox, resultMessage)
                        ' Owner may be Nothing when no form is attached, in which case the drawing
                        ' is skipped and only the text is updated.
                        If Owner IsNot Nothing Then
                            DisplayBestActiveForceSolution(Owner)
                            Owner.Refresh()
                        End If
                    End If
                    ' The adaptive parameters are updated after the statistics for this generation
                    ' are computed.
                    If _swarmSettings.UseScaling Then
                        UpdateActiveForceAdaptiveParameters(generation)
                    End If
                    ' Convergence is checked after the adaptive update. Leaving here skips the
                    ' diversity step for that generation.
                    If CheckActiveForceConvergence() Then
                        resultMessage = "Convergence Reached At Generation: " & generation
                        UnitConversions.Update_TXTbox(ResultsTextBox, resultMessage)
                        Exit For
                    End If
                    ' Diversity maintenance runs on generations 10, 20, 30, ... and only if
                    ' convergence has not ended the loop in that generation.
                    If generation Mod 10 = 0 Then
                        MaintainActiveForceSwarmDiversity(section, gridLine, TempUserCode, MyGrainSize, AllBoreholes, LogFile)
                    End If
                Next

                'LOCAL REFINEMENT - Final optimization phase
                resultMessage = "Complete Search Iterations - Final Optimization Phase"
                ' Local refinement runs whether the loop used every generation or stopped on
                ' convergence.
                UnitConversions.Update_TXTbox(ResultsTextBox, resultMessage)
                LocalActiveForceRefinementSearch(gridLine, section, TempUserCode, MyGrainSize, AllBoreholes, SearchLimits, FoSType, SoilCode, GroundX, GroundY, dxGeometry, Y_Bottom, Y_Top, Fs_st, lockImage, ForceWideOpen, LogFile)

                ' The final results are written into PassiveScreenSurface together with the grid
                ' line and the search settings.
                FinalizeActiveForcePSOResults(PassiveScreenSurface, gridLine, section, SearchLimits)

                ' The elapsed time is stored in the statistics as well as reported.
                SwarmStatistics3.Elapsed = Now - tstart
                resultMessage = "Optimal Geometry Found Is:  FoS = " & Math.Round(BestActiveForce, 4) & section.ProjectInfo.b & " Completed After " & Math.Round(SwarmStatistics3.Elapsed.TotalSeconds, 1) & " Seconds"
                UnitConversions.Update_TXTbox(ResultsTextBox, resultMessage)

            Catch ex As Exception
                ' Only the exception message reaches the text box; the caller sees a normal
                ' return.
                resultMessage = "Error during PSO analysis: " & ex.Message
                UnitConversions.Update_TXTbox(ResultsTextBox, resultMessage)
            End Try
        End Sub

    End Class

End Module
