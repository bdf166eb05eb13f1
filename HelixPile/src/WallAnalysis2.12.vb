' Estimates active earth thrusts on a wall for one stage and turns them into spring pressures. It
' does this by running trial failure surfaces from a list of elevations down the wall.
' AnalysisSettings holds the search parameters, and each of its constructors or Reset fills them
' from resource values with overrides when the unit system is above 1. AnalyzeWallThrustsActive
' builds the elevation list (layer splits, spacing limits, water level) and creates one
' ActiveSurfaceAnalyzer per elevation in Candidates. It runs each candidate, then rescales the
' Rankine spring pressures so the force between successive candidate elevations matches the
' increase in each candidate's BestForce. Candidates is the state shared by every later step; it
' is Nothing until a search has run or after a search fails.
Partial Module WallAnalysis2
    Partial Public Class AnalysisSettings

        ' Public Parameters

        'Parameters for Hwall3D and washallow

        Public Sub New(ByRef aProjectInfo As ProjectInfoHelper.ProjectInfo2)
            ' Search defaults come from resource values. When the unit system is above 1, the
            ' step, start and tolerance values are replaced. Reset3D then fills the 3D fields.
            nDIV = BinaryResources.GetInt(3)    'use a good fine number for analysis
            ElevationStep = BinaryResources.GetDouble(60)
            LayerCount = BinaryResources.GetInt(15)  '# of trial failure surfaces
            DXstart = 1
            DXtol = BinaryResources.GetDouble(16)
            mMin = BinaryResources.GetDouble(1)
            mMax = BinaryResources.GetDouble(15)
            If aProjectInfo.UnitSystem > 1 Then
                ElevationStep = 2
                DXstart = 0.5
                DXtol = BinaryResources.GetDouble(69)
            End If
            Reset3D(aProjectInfo)
        End Sub

        ' Without a project: the fields keep their declared defaults, for callers that set the few they need
        Public Sub New()
        End Sub

        'Special constructor that doesn't set width parmeters
        Public Sub New(ByRef aProjectInfo As ProjectInfoHelper.ProjectInfo2, ByVal [nothing] As Boolean)
            ' Same defaults as the first constructor, but Reset3D is never called, so the 3D
            ' fields keep their declared values.
            nDIV = BinaryResources.GetInt(3)    'use a good fine number for analysis
            ElevationStep = BinaryResources.GetDouble(60)
            LayerCount = BinaryResources.GetInt(15)  '# of trial failure surfaces
            DXstart = 1
            DXtol = BinaryResources.GetDouble(16)
            mMin = BinaryResources.GetDouble(1)
            mMax = BinaryResources.GetDouble(15)
            If aProjectInfo.UnitSystem > 1 Then
                ElevationStep = 2
                DXstart = 0.5
                DXtol = BinaryResources.GetDouble(69)
            End If
            ' The Boolean only swaps the mMin and mMax resource values, which sets the horizontal
            ' search range used in SetCriticalSearchSettings.
            If [nothing] Then
                mMin = BinaryResources.GetDouble(247)
                mMax = BinaryResources.GetDouble(60)
            End If
        End Sub


        Public Sub Reset(ByRef aProjectInfo As ProjectInfoHelper.ProjectInfo2)
            ' Restores every search and 3D setting, and sets SearchAlgorithm to 0. Unlike Reset3D,
            ' it leaves UseLimitSVE3D unchanged.
            nDIV = BinaryResources.GetInt(3)    'use a good fine number for analysis
            ElevationStep = BinaryResources.GetDouble(60)
            LayerCount = BinaryResources.GetInt(15)  '# of trial failure surfaces
            DXstart = 1
            DXtol = BinaryResources.GetDouble(16)
            mMin = BinaryResources.GetDouble(1)
            mMax = BinaryResources.GetDouble(15)
            Is3D = False
            Width3D = BinaryResources.GetDouble(88)
            RC_Side = BinaryResources.GetDouble(429)
            UseHwall3D = False
            Limit3DHP = 0.5
            SearchAlgorithm = 0
            If aProjectInfo.UnitSystem > 1 Then
                ElevationStep = 2
                DXstart = 0.5
                DXtol = BinaryResources.GetDouble(69)
                Width3D = BinaryResources.GetDouble(87)
            End If

            ' Dropping the candidates makes any later pressure adjustment wait for a new
            ' AnalyzeWallThrustsActive run.
            Candidates = Nothing
        End Sub


        Public Sub Reset3D(ByRef aProjectInfo As ProjectInfoHelper.ProjectInfo2)
            ' Only the 3D fields are touched, so the 2D search settings set before this call
            ' survive.
            Is3D = False
            Width3D = BinaryResources.GetDouble(88)
            RC_Side = BinaryResources.GetDouble(429)
            UseHwall3D = False
            UseLimitSVE3D = True
            Limit3DHP = 0.5
            If aProjectInfo.UnitSystem > 1 Then
                Width3D = BinaryResources.GetDouble(87)
            End If
        End Sub


        Public Sub AnalyzeWallThrustsActive(ByRef iStage As Integer, ByRef aoStage As WallAnalysis.WallSolver, ByRef iWall As Integer, ByRef aWall As StageListHelpers.StageSettings, ByRef aoln As SummaryTableBuilder.DesignSection,
            ByRef qwt As BoringHelpers.Boring, ByRef atomTL As List(Of EarthPressure.SoilLayer2), ByRef txtbox As System.Windows.Forms.TextBox, ByRef myMainForm As HelixPile.FormMainNew,
                ByRef UseCircleAlgorithm As Boolean, ByRef UsePREDRILL As Boolean, ByRef UseNonCircleAlgorithm As Boolean,
            ByRef UseProgBardsim As Boolean, ByRef DX As FileUtilities.LogFile, ByRef ShowCircleArc As Boolean, ByRef ats As CountryLookup.ProjectModel, ByRef UseADR3 As Integer)

            ' Stays False on every exit path until the search and any pressure adjustment have
            ' finished.
            IsCalculated = False

            'Find Top Elevation to evaluate active forces to.
            Dim iTOP, iI1, iBottomActive As Integer
            Dim z As Double
            Dim iWaterRef As Integer
            ' z is the ground elevation against the wall on the analysed side: the last
            ' left-surface point for iWall of 0 or less, otherwise the first right-surface point.
            If iWall <= 0 Then
                z = aWall.LeftSurface(aWall.LeftSurface.GetUpperBound(0)).Y
            Else
                z = aWall.RightSurface(0).Y
            End If
            iTOP = WallDesign.Find_iAtEL(aoStage, aWall.WallTopActive)
            iBottomActive = WallDesign.Find_iAtEL(aoStage, aWall.WallBottomActive)
            iI1 = WallDesign.Find_iAtEL(aoStage, z)
            ' Node indices grow downward, since the integrations below take EL(i) - EL(i+1) as a
            ' positive height. Taking the larger index therefore starts at the lower of the wall
            ' top and the ground.
            iTOP = Math.Max(iTOP, iI1)
            ' When neither elevation matched a node, ground at or above the wall top starts the
            ' range at node 0. Otherwise iTOP stays negative.
            If iTOP < 0 Then    'Special case in HP, adjacent piles dont' go below top of wall on live side of wall, let top pile go act to GS
                If z >= aWall.WallTopActive Then iTOP = 0 : iI1 = 0
            End If
            ' Nothing is computed, and IsCalculated stays False, unless the active range has
            ' positive height.
            If (aoStage.RES.EL(iTOP) - aoStage.RES.EL(iBottomActive)) > 0 Then
                Dim aqwt As New BoringHelpers.Boring(False, False)
                Dim xt, WaterEL As Double
                ' The search origin is the wall x, or the first right-surface x for a right-side
                ' wall. The water elevation and the equivalent boring are both taken at that x.
                xt = aoStage.RES.x
                If iWall > 0 Then xt = aWall.RightSurface(0).X
                WaterEL = FlowBoundaryHelpers.Water_EL(iStage, xt, aoln, iWaterRef, aoln.Walls(0).Stages(iStage))

                'Create an equivalent Q layer
                ' Set qwt at boring, or equivalent boring, with additional layer
                If aoln.UseCustomLineMode Then
                    ' In custom line mode the boring is rebuilt at xt; otherwise the project
                    ' boring is copied. In both cases the analysis works on aqwt, not on qwt.
                    aoln.SurfaceLines(0).GenerateEquivalentBoringAtX(iStage, xt, aoln, aqwt, atomTL, ats)
                Else
                    qwt.CopyTo(aqwt, False, False)
                End If

                ' The list is cut off at the ground when the ground is below the wall top.
                Dim WallTop As Double = Math.Min(aWall.WallTopActive, z)
                Dim tzl() As Double = Nothing
                ' The order matters: the layer splits give the base list, the spacing check fills
                ' large gaps, and the water point is added last. ResetSearchSurfaces needs the
                ' final list because it makes one candidate per entry.
                Call SplitLayerElevationsInActiveWall(WallTop, aWall.WallBottomActive, tzl, aqwt, True)
                Call CheckElevationSpacings(tzl, ElevationStep, WallTop)
                Call InsertGWTpointEL(tzl, WaterEL, WallTop, aWall.WallBottomActive)
                Call ResetSearchSurfaces(tzl, WallTop, iWall, xt, aoln.ProjectInfo)

                ' Must run before AnalyzeCriticalSurfaces, which copies SVEmaxLIM3D into each
                ' candidate's CenterRadius.
                If Is3D = True Then SVEmaxLIM3D = MaxLimitingSVE3D(aoStage, aWall, iStage)

                AnalyzeCriticalSurfaces(iStage, aoln, aqwt, atomTL, txtbox, myMainForm, UseCircleAlgorithm, UsePREDRILL, UseNonCircleAlgorithm, DX, ShowCircleArc, ats, UseADR3)
                ' AnalyzeCriticalSurfaces clears Candidates when a candidate throws, so the sub
                ' exits here with IsCalculated False.
                If Candidates Is Nothing Then Exit Sub

                If UseProgBardsim Then

                    ' Rankine pressures are set first. The adjustment then scales them so the
                    ' integrated force matches the candidates' forces. iWall is passed as iIsNode,
                    ' and ShowCircleArc is passed as True.
                    SetUpLateralSoilPressuresActive(iStage, aoStage, iWall, aWall)
                    AdjustPressuresOnWallActiveSearch(iStage, aoStage, iTOP, iWall, True, aWall, aoln)
                    If aWall.FactorSettingsLeft.SmoothingMethod > 0 Then
                        AdjustPressuresOnWallEnhancedActive(iStage, aoStage, iTOP, iWall, aWall, ats, aoln, UseADR3)
                    End If
                End If

                ' Also reached when UseProgBardsim is False; in that case only the candidate
                ' search has run.
                IsCalculated = True
            End If
        End Sub


        ''' <summary>
        ''' Builds a descending elevation list from TL down to BL. It includes each boring layer
        ''' elevation strictly between them and always ends with BL. Example without UseHOR: TL 20,
        ''' BL 0 and layers at 15 and 8 give {15, 8, 0}.
        ''' </summary>
        Private Sub SplitLayerElevationsInActiveWall(ByRef TL As Double, ByRef BL As Double, ByRef tzl() As Double, ByRef qwt As BoringHelpers.Boring, ByRef UseHOR As Boolean)
            Dim n As Integer

            Dim i, ii As Integer
            Dim ytemp As Double
            ' ytemp tracks the previous elevation, starting at TL, so each midpoint lies halfway
            ' up to it. With TL 20 and a layer at 15, the midpoint is 17.5.
            ytemp = TL
            tzl = Nothing
            ii = -1
            'Insert all relevant points between TL and BL
            n = qwt.Nlayers
            ' Layers are read from index 1 to Nlayers. Elevations equal to TL or BL are skipped,
            ' so BL is never duplicated.
            For i = 1 To n
                If qwt.Layers(i).EL < TL And qwt.Layers(i).EL > BL Then
                    If Not UseHOR Then
                        ii = ii + 1
                        ReDim Preserve tzl(ii)
                        tzl(ii) = qwt.Layers(i).EL
                    Else
                        ' With UseHOR the array grows by a resource step. The code writes the
                        ' midpoint at ii - 1 and the layer elevation at ii.
                        ii = ii + BinaryResources.GetInt(3)
                        ReDim Preserve tzl(ii)
                        tzl(ii - 1) = qwt.Layers(i).EL + (ytemp - qwt.Layers(i).EL) / 2
                        tzl(ii) = qwt.Layers(i).EL
                        ytemp = qwt.Layers(i).EL
                    End If
                End If
            Next
            ' BL is always appended, so the list has at least one entry even with no layers in
            ' range. The later GetUpperBound calls need that.
            If Not UseHOR Then
                ii = ii + 1
                ReDim Preserve tzl(ii)
                tzl(ii) = BL
            Else
                ii = ii + BinaryResources.GetInt(3)
                ReDim Preserve tzl(ii)
                tzl(ii - 1) = BL + (ytemp - BL) / 2
                tzl(ii) = BL
            End If

        End Sub


        ''' <summary>
        ''' Inserts evenly spaced points wherever two neighbours, or TopofRange and the first entry,
        ''' are more than DZ apart. The list must be non-empty and in descending order.
        ''' </summary>
        Private Sub CheckElevationSpacings(ByRef zl() As Double, ByRef DZ As Double, ByVal TopofRange As Double)

            Dim n, i As Integer
            Dim elnext As Double
            n = zl.GetUpperBound(0)
            n = zl.GetUpperBound(0)
            ' n is read before any insertion. Points added in this pass push later entries past
            ' the end of the loop, so the backward pass below covers what this one misses.
            For i = 0 To Math.Max(n - 1, 0)

                ' Only at index 0 is the gap measured from TopofRange, so the top of the range
                ' gets points too.
                If i = 0 Then
                    elnext = TopofRange
                    If (elnext - zl(i)) > DZ Then
                        Call InsertPointsEL(zl, elnext, DZ, i)
                    End If
                Else
                    elnext = zl(i)
                    If (zl(i) - zl(i + 1)) > DZ Then
                        Call InsertPointsEL(zl, elnext, DZ, i + 1)
                    End If
                End If
            Next

            ' Walking from the bottom up means an insertion at i shifts only entries at i and
            ' below, so index i - 1 still refers to the same elevation on the next step.
            n = zl.GetUpperBound(0)
            If (n > BinaryResources.GetInt(3)) Then

                For i = n To BinaryResources.GetInt(3) Step -1
                    elnext = zl(i - 1)
                    If (elnext - zl(i)) > DZ Then Call InsertPointsEL(zl, elnext, DZ, i)
                Next i
            End If

        End Sub


        Private Sub InsertPointsEL(ByRef array() As Double, ByRef TopOfDivisionEL As Double, ByRef DZmax As Double, ByRef i_Below As Integer)
            Dim nn, n As Integer
            Dim dz, yt As Double
            ' Callers only call this when the gap exceeds DZmax, so the ratio is above 1 and nn is
            ' at least 1. CInt rounds halves to even. Example: a gap of 7 with DZmax 2 gives nn =
            ' 4 and dz = 1.75. Since 1.75 is not above 2, nn stays 4 and three points are
            ' inserted. A gap of 4.8 gives nn = 2 and dz = 2.4, so nn becomes 3 and dz 1.6.
            nn = CInt((TopOfDivisionEL - array(i_Below)) / DZmax)
            dz = (TopOfDivisionEL - array(i_Below)) / nn
            If (dz > DZmax) Then
                nn = nn + 1
                dz = (TopOfDivisionEL - array(i_Below)) / nn
            End If
            ' Each point goes in at the same index, lowest first. Each later, higher point lands
            ' above the previous one. With top 10, dz 2.5 and nn 4, the values 2.5 below, 5 below
            ' and 7.5 below the top are added.
            For n = nn - 1 To 1 Step -1
                yt = TopOfDivisionEL - n * dz
                Call GeometryHelpers.Array_InsertPoint(array, yt, i_Below)
            Next n
        End Sub
        Private Sub InsertGWTpointEL(ByRef array() As Double, ByRef wt As Double, ByRef TopofRange As Double, ByRef BotOfRange As Double)

            ' A water level at or outside either end of the range adds nothing, because the ends
            ' are already in the list.
            If wt >= TopofRange Then Exit Sub
            If wt <= BotOfRange Then Exit Sub

            Dim i, n As Integer
            n = array.GetUpperBound(0)
            For i = 0 To n
                ' A water level that matches an existing entry after rounding is not added again,
                ' so no zero-height interval is created.
                If Math.Round(wt, BinaryResources.GetInt(2)) = Math.Round(array(i), BinaryResources.GetInt(2)) Then Exit Sub
                ' The list is descending, so the first entry below the water level is where the
                ' new point goes to keep the order.
                If wt > array(i) Then
                    Call GeometryHelpers.Array_InsertPoint(array, wt, i)
                    Exit Sub
                End If
            Next


        End Sub
        Private Sub ResetSearchSurfaces(ByRef tzl() As Double, ByRef WallTOP As Double, ByRef WallNumber As Integer, ByRef xt As Double, ByRef aProjectInfo As ProjectInfoHelper.ProjectInfo2)

            Dim fn, i, n As Integer

            ' One candidate is made per elevation. Each has its bottom at tzl(i) and its top at
            ' WallTOP, so candidate i covers the wall from the top down to tzl(i).
            n = tzl.GetUpperBound(0)
            ReDim Candidates(n)
            fn = n
            For i = 0 To fn
                Candidates(i) = New ActiveSurfaceAnalyzer
                Call SetCriticalSearchSettings(Candidates(i), tzl(i), WallTOP, WallNumber, xt, aProjectInfo)
            Next i

        End Sub


        Public Sub SetCriticalSearchSettings(ByRef aa As ActiveSurfaceAnalyzer, ByRef ELBot As Double, ByRef ELTop As Double, ByRef iRefWall As Int32,
                                                    ByRef xt As Double, ByRef aProjectInfo As ProjectInfoHelper.ProjectInfo2)
            Dim dh As Double
            dh = ELTop - ELBot
            '1100903:  include mMin for mMax case and vice versa to account for width>height, TestArch model.
            If iRefWall <= 0 Then
                ' For the left side the search runs from dh*mMax to dh*mMin behind xt. With xt 50,
                ' dh 10, mMin 0.5 and mMax 3, BaseDistance is 20 and EndPosition is 45. The right
                ' side mirrors this with positive offsets.
                aa.BaseDistance = xt - dh * mMax
                aa.EndPosition = xt - dh * mMin
            Else
                aa.BaseDistance = xt + dh * mMin
                aa.EndPosition = xt + dh * mMax
            End If

            ' The increment shrinks with smaller heights and with more trial surfaces, so shallow
            ' candidates are searched in finer steps.
            aa.AutoIncrement = dh / ((LayerCount + 1) * BinaryResources.GetInt(16))

            ' The tolerance is DXtol unless a resource fraction of the increment is smaller.
            aa.BestForceValue = Math.Min(DXtol, aa.AutoIncrement / BinaryResources.GetDouble(97))
            aa.ReferencePoint.X = xt
            aa.ReferencePoint.Y = ELBot
            aa.CognitiveWeight = BinaryResources.GetDouble(60)
            If aProjectInfo.UnitSystem > 1 Then aa.CognitiveWeight = BinaryResources.GetDouble(83)
            ' The value is capped by dh*mMin scaled by a resource value, so it cannot exceed what
            ' the candidate's shortest search distance allows.
            aa.CognitiveWeight = Math.Min(aa.CognitiveWeight, dh * mMin / BinaryResources.GetDouble(60))
            aa.IterationCount = LayerCount
            aa.DR_Side = iRefWall

        End Sub


        Public Function MaxLimitingSVE3D(ByRef aoStage As WallAnalysis.WallSolver, ByRef aWall As StageListHelpers.StageSettings, ByRef iStage As Integer) As Double
            Dim i1 As Integer
            Dim EL1 As Double
            Dim W, W2 As Double

            ' EL1 is the higher of the two ground surfaces at the wall, but never above the active
            ' wall top.
            EL1 = Math.Min(Math.Max(aWall.LeftSurface(aWall.LeftSurface.GetUpperBound(0)).Y, aWall.RightSurface(0).Y), aWall.WallTopActive)
            W = EL1 - aWall.WallBottomActive
            ' W is the full active height and W2 is the difference between the two grounds.
            ' UseHwall3D picks which one Limit3DHP scales.
            W2 = EL1 - Math.Min(aWall.LeftSurface(aWall.LeftSurface.GetUpperBound(0)).Y, aWall.RightSurface(0).Y)  'width in passive mode
            Dim H As Double
            If UseHwall3D Then
                H = W * Limit3DHP
            Else
                H = W2 * Limit3DHP
            End If
            ' The depth is capped at Width3D. Example: EL1 100, bottom 80, Limit3DHP 0.5 with
            ' UseHwall3D gives H 10, so the stress is read at elevation 90.
            H = Math.Min(H, Width3D)
            Dim EL2 As Double = EL1 - H
            i1 = WallDesign.Find_iAtEL(aoStage, EL2)
            ' Clamping keeps the node index inside RES.EL when Find_iAtEL returns an index beyond
            ' either end.
            i1 = Math.Min(i1, aoStage.RES.EL.GetUpperBound(0))
            i1 = Math.Max(i1, 0)
            ' DR_Side of 0 or less reads AtRestV at the node; any other value reads ResultsRa.
            If aWall.DR_Side <= 0 Then
                MaxLimitingSVE3D = aoStage.AtRestV(i1, iStage)
            Else
                MaxLimitingSVE3D = aoStage.ResultsRa(i1, iStage)
            End If
        End Function


        Private Sub AnalyzeCriticalSurfaces(ByRef iStage As Integer, ByRef aoln As SummaryTableBuilder.DesignSection, ByRef qwt As BoringHelpers.Boring,
                                        ByRef atomTL As List(Of EarthPressure.SoilLayer2), ByRef txtbox As System.Windows.Forms.TextBox, ByRef myMainForm As HelixPile.FormMainNew,
                                        ByRef UseCircleAlgorithm As Boolean, ByRef UsePREDRILL As Boolean, ByRef UseNonCircleAlgorithm As Boolean,
                                        ByRef DX As FileUtilities.LogFile, ByRef ShowCircleArc As Boolean, ByRef ats As CountryLookup.ProjectModel, ByRef UseADR3 As Integer)

            Dim i, To0 As Integer
            ' Candidates must have been created by ResetSearchSurfaces before this runs; it is not
            ' checked for Nothing.
            To0 = Candidates.GetUpperBound(0)
            Try
                ' If one candidate throws, the message is shown and the candidates after it are
                ' not analyzed. The candidates are then cleared so the caller leaves IsCalculated
                ' False.
                For i = 0 To To0
                    ' Each candidate gets a fresh SlopeAnalysis and a copy of the shared 3D and
                    ' search settings before its own search runs. Changing those settings
                    ' afterwards does not affect finished candidates.
                    Candidates(i).Boundary = New SlopeStability2.SlopeAnalysis
                    Candidates(i).Is3D = Is3D
                    Candidates(i).RC_Side = RC_Side
                    Candidates(i).CenterRadius = SVEmaxLIM3D
                    Candidates(i).ApplyCorrection = UseLimitSVE3D
                    Candidates(i).Width3D = Width3D
                    ' A zero width would disable the 3D correction, so a resource default replaces
                    ' it.
                    If Candidates(i).Width3D = 0 Then Candidates(i).Width3D = BinaryResources.GetDouble(236)
                    Candidates(i).IncludeNailsInRes = IncludeNailsInRes
                    Candidates(i).InitialIncrementType = InitialIncrementType
                    Candidates(i).StepIncrement = StepIncrement
                    Candidates(i).SearchAlgorithm = SearchAlgorithm
                    Candidates(i).AnalyzeActiveSurfaceAutoIterationWithAlgorithmSelection(iStage, aoln, qwt, atomTL, Candidates(i).Boundary, txtbox, myMainForm, UseCircleAlgorithm, UsePREDRILL, UseNonCircleAlgorithm, False, DX, ShowCircleArc, ats, UseADR3)
                Next

            Catch ex As Exception
                MsgBox(ex.ToString)
                Candidates = Nothing
            End Try

            'this sub will calculate and store the minimum SR for the provided search surface
        End Sub


        Private Sub SetUpLateralSoilPressuresActive(ByRef iStage As Integer, ByRef aoStage As WallAnalysis.WallSolver, ByRef iWall As Integer, ByRef aWall As StageListHelpers.StageSettings)

            Dim i, n, z1, z2 As Integer
            Dim zEL As Double

            If iWall <= 0 Then
                zEL = aWall.LeftSurface(aWall.LeftSurface.GetUpperBound(0)).Y
            Else
                zEL = aWall.RightSurface(0).Y
            End If
            z1 = WallDesign.Find_iAtEL(aoStage, aWall.WallTopActive)
            z2 = WallDesign.Find_iAtEL(aoStage, aWall.WallBottomActive)
            ' Only iWall -1 and 1 set springs. Any other value, including 0, leaves every spring
            ' as it is.
            Select Case iWall

                Case -1 'Both sides passive (For HP cantilever method)

                    ' For -1, both active spring sets across all nodes get Rankine pressure from
                    ' the AtRestV vertical stress.
                    n = aoStage.RES.EL.GetUpperBound(0)
                    For i = 0 To n
                        Call SetSpringKaRankine(aoStage.ActiveSpringsA(i), iStage, aoStage.AtRestV(i, iStage))
                        Call SetSpringKaRankine(aoStage.ActiveSpringsB(i), iStage, aoStage.AtRestV(i, iStage))
                    Next

                ' For 1, the passive springs use ResultsRa as their vertical stress.
                Case 1

                    n = aoStage.RES.EL.GetUpperBound(0)
                    For i = 0 To n
                        Call SetSpringKaRankine(aoStage.PassiveSpringsA(i), iStage, aoStage.ResultsRa(i, iStage))
                        Call SetSpringKaRankine(aoStage.PassiveSpringsB(i), iStage, aoStage.ResultsRa(i, iStage))
                    Next
            End Select
        End Sub


        ''' <summary>
        ''' The Ka route of the active side (in place of the wedge search): at every node the
        ''' vertical stress under the stage's ground surface, as the slope solvers take it, gives the
        ''' springs their Rankine pressure (SetSpringKaRankine). A cw of 0 or less is the active
        ''' springs' side, any other the passive springs'.
        ''' </summary>
        Public Sub CheckSlopeActive_VerticalStressKaApproach(ByVal iStage As Integer, ByVal cw As Integer, ByRef aoStage As WallAnalysis.WallSolver, ByRef WaterOptions As FlowBoundaryHelpers.AnalysisOptions,
                                                             ByRef aWall As StageListHelpers.StageSettings, ByRef aBoring As BoringHelpers.Boring,
                                                             ByRef aSoils As List(Of EarthPressure.SoilLayer2), ByRef aCodes As SoilCodeDefaults.SoilCodeSet,
                                                             ByVal SearchCase As Integer, ByRef aoln As SummaryTableBuilder.DesignSection,
                                                             ByRef aRetainingWall As WallAnalysis.RetainingWall, ByRef aProject As CountryLookup.ProjectModel)
            Dim WaterLeft, WaterRight As Double
            ' The water elevation is read at the wall x. cw selects the left value when 0 or less
            ' and the right value otherwise, matching the spring side chosen below.
            aWall.GetLeftRightWaterElev(WaterLeft, WaterRight, aoStage.RES.x)
            Dim WaterEl As Double = WaterLeft
            If cw > 0 Then WaterEl = WaterRight
            For i As Integer = 0 To aoStage.RES.EL.GetUpperBound(0)
                ' The vertical stress is recomputed at each node, so the result does not depend on
                ' any earlier search.
                Dim VerticalStress As Double = SurfaceCalculations.SVE(aProject.Slabs, iStage, aoStage.RES.x, aoStage.RES.EL(i), WaterEl, aoStage.WaterPressureO(i, iStage),
                                                                       aWall, aBoring, aRetainingWall, True, SearchCase, aSoils, aoln, True, False, aCodes, True, aProject)
                If cw <= 0 Then
                    SetSpringKaRankine(aoStage.ActiveSpringsA(i), iStage, VerticalStress)
                    SetSpringKaRankine(aoStage.ActiveSpringsB(i), iStage, VerticalStress)
                Else
                    SetSpringKaRankine(aoStage.PassiveSpringsA(i), iStage, VerticalStress)
                    SetSpringKaRankine(aoStage.PassiveSpringsB(i), iStage, VerticalStress)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sets the Rankine active pressure on one spring for stage i. The pressure is stored in
        ''' both Porosity and R, and springs that are inactive for that stage are left untouched.
        ''' </summary>
        Private Sub SetSpringKaRankine(ByRef akl As SoilMath.SoilData2, ByRef i As Integer, ByRef v As Double)
            Dim ka As Double

            If akl.IsActive(i) Then
                ' Rankine_Ka takes the spring's VoidRatio value as its input.
                ka = EarthPressure.Rankine_Ka(akl.VoidRatio(i), True)
                ' Example: ka 0.25, v 100 and cohesion 10 give 25 - 20*0.5 = 15. Cohesion large
                ' enough to make this negative is clipped to 0, so no tension is applied.
                akl.Porosity(i) = ka * v - 2 * akl.Cohesion(i) * Math.Sqrt(ka)
                akl.Porosity(i) = Math.Max(akl.Porosity(i), 0)
                akl.R(i) = akl.Porosity(i)
            End If

        End Sub


        ''' <summary>
        ''' Integrates spring pressure over node intervals by the trapezoid rule. It pairs the B
        ''' spring of the upper node with the A spring of the lower node. Example: pressures 4 and 6
        ''' across elevations 10 and 8 give (4+6)/2*2 = 10.
        ''' </summary>
        Private Function IntegrateWallForce(ByRef iStage As Integer, ByRef aoStage As WallAnalysis.WallSolver, ByRef iTopofRange As Integer, ByRef iBottomofRange As Integer, ByRef IsNode As Integer) As Double
            Dim i As Integer
            Dim Force As Double
            ' -1 integrates the active springs and 1 the passive springs; any other IsNode returns
            ' 0.
            Select Case IsNode
                Case -1
                    For i = iTopofRange To iBottomofRange - 1
                        Force += (aoStage.ActiveSpringsB(i).R(iStage) + aoStage.ActiveSpringsA(i + 1).R(iStage)) / 2 _
                            * (aoStage.RES.EL(i) - aoStage.RES.EL(i + 1))
                    Next i
                Case 1
                    For i = iTopofRange To iBottomofRange - 1
                        Force += (aoStage.PassiveSpringsB(i).R(iStage) + aoStage.PassiveSpringsA(i + 1).R(iStage)) / 2 _
                            * (aoStage.RES.EL(i) - aoStage.RES.EL(i + 1))
                    Next i
            End Select

            Return Force
        End Function


        Private Sub AdjustPressuresOnWall(ByRef iStage As Integer, ByRef aoStage As WallAnalysis.WallSolver, ByRef TopOfIteration As Integer, ByRef iIsNode As Integer, ByRef ShowCircleArc As Boolean)
            Dim EL1 As Integer
            Dim io_interval, imax, ielfnd As Integer
            '#### DEPRECATE THIS CALL IF FX ARE MINIMALLY INFLUENCED BY TOP OF CALC ####

            imax = Candidates.GetUpperBound(0)
            ' Interval k runs from the previous candidate's node down to candidate k's node. The
            ' first interval starts at TopOfIteration, so the intervals cover the wall without
            ' gaps.
            For io_interval = 0 To imax
                If io_interval = 0 Then
                    EL1 = TopOfIteration
                    ielfnd = WallDesign.Find_iAtEL(aoStage, Candidates(io_interval).ReferencePoint.Y)
                Else
                    ielfnd = WallDesign.Find_iAtEL(aoStage, Candidates(io_interval).ReferencePoint.Y)
                End If

                Call AdjustPressuresOnInterval(iStage, EL1, ielfnd, aoStage, iIsNode, TopOfIteration, ShowCircleArc, Candidates(io_interval).BestForce)
                EL1 = ielfnd
            Next io_interval

            ' After all intervals, the B spring at the deepest candidate node is set to zero, so
            ' nothing below the last searched surface carries pressure from this adjustment.
            Select Case iIsNode
                Case -1
                    aoStage.ActiveSpringsB(ielfnd).R(iStage) = 0
                Case 1
                    aoStage.PassiveSpringsB(ielfnd).R(iStage) = 0
            End Select

            'IT IS NECESSARY DO DO THIS AGAIN, SINCE TWO ELEVATIONS WERE ADDED TO ARRAY
            For io_interval = 0 To imax
                ' This runs after every interval has been scaled, so the node corrections see the
                ' final pressures on both sides of each node.
                ielfnd = WallDesign.Find_iAtEL(aoStage, Candidates(io_interval).ReferencePoint.Y)
                AdjustNodePointPressures(iStage, aoStage, iIsNode, ielfnd)
            Next io_interval

        End Sub


        Private Sub AdjustPressuresOnWallActiveSearch(ByRef iStage As Integer, ByRef aoStage As WallAnalysis.WallSolver, ByRef TopOfIteration As Integer, ByRef iIsNode As Integer, ByRef ShowCircleArc As Boolean, ByRef aWall As StageListHelpers.StageSettings, ByRef aoln As SummaryTableBuilder.DesignSection)
            Dim EL1 As Integer
            Dim FX As Double
            Dim i, io_interval, imax, ielfnd As Integer
            '#### DEPRECATE THIS CALL IF FX ARE MINIMALLY INFLUENCED BY TOP OF CALC ####

            imax = Candidates.GetUpperBound(0)

            Dim fac, el2 As Double
            ' fac becomes the lowest allowed scaling ratio for each interval. It stays 1 when the
            ' ground on the analysed side never drops more than a resource tolerance below its
            ' surface elevation. Any lower point sets it to 0.
            fac = 1
            ' 0 is grouped with -1 here, but IntegrateWallForce returns 0 for an IsNode of 0.
            Select Case iIsNode
                Case -1, 0
                    el2 = aWall.GetSurfaceELleft()
                    For i = 0 To aWall.LeftSurface.GetUpperBound(0)
                        If aWall.LeftSurface(i).Y < el2 - BinaryResources.GetDouble(1) Then fac = 0 : Exit For
                    Next
                Case 1
                    el2 = aWall.GetSurfaceELright()
                    For i = 0 To aWall.RightSurface.GetUpperBound(0)
                        If aWall.RightSurface(i).Y < el2 - BinaryResources.GetDouble(1) Then fac = 0 : Exit For
                    Next
            End Select

            For io_interval = 0 To imax

                If io_interval = 0 Then
                    EL1 = TopOfIteration
                    ielfnd = WallDesign.Find_iAtEL(aoStage, Candidates(io_interval).ReferencePoint.Y)
                    ' FX is the force a candidate adds over the one above it. For the first
                    ' candidate it is the whole BestForce. Example: forces 10 and 25 give FX 10,
                    ' then 15.
                    FX = Candidates(io_interval).BestForce
                Else
                    ielfnd = WallDesign.Find_iAtEL(aoStage, Candidates(io_interval).ReferencePoint.Y)
                    FX = Candidates(io_interval).BestForce - Candidates(io_interval - 1).BestForce
                End If

                ' BestForce is passed as FX and the increment as dFX. fac is passed as
                ' dFX_ratioLimit.
                Call AdjustPressuresOnIntervalActive(iStage, EL1, ielfnd, aoStage, iIsNode, TopOfIteration, ShowCircleArc, Candidates(io_interval).BestForce,
                                                     aWall, aoln, FX, fac)
                EL1 = ielfnd
            Next io_interval

            ' As in AdjustPressuresOnWall, the B spring at the deepest candidate node is zeroed
            ' before the node corrections.
            Select Case iIsNode
                Case -1
                    aoStage.ActiveSpringsB(ielfnd).R(iStage) = 0
                Case 1
                    aoStage.PassiveSpringsB(ielfnd).R(iStage) = 0
            End Select
            For io_interval = 0 To imax
                ielfnd = WallDesign.Find_iAtEL(aoStage, Candidates(io_interval).ReferencePoint.Y)
                AdjustNodePointPressures(iStage, aoStage, iIsNode, ielfnd)
            Next

        End Sub


        ''' <summary>
        ''' Makes each shallower candidate carry less force than the next deeper one when it does
        ''' not already. The force is scaled by the depth ratio below node elev raised to a resource
        ''' exponent.
        ''' </summary>
        Private Sub AdjustPassiveWedgeForceForLowerForce(ByRef iStage As Integer, ByRef aoStage As WallAnalysis.WallSolver, ByVal elev As Integer)
            Dim i As Integer
            Dim j As Integer
            Dim h1, h2, h3 As Double
            Dim expon As Double
            j = Candidates.GetUpperBound(0)
            ' With a single candidate there is nothing to compare.
            If j = 0 Then Exit Sub
            h1 = aoStage.RES.EL(elev)
            expon = BinaryResources.GetDouble(50) 'this is the exponent factor on Pw if passive resistance is mobilized for lower SVE
            ' The walk goes from the bottom up, so each replacement uses the deeper candidate's
            ' force after that force has already been corrected.
            For i = j - 1 To 0 Step -1
                If Candidates(i).BestForce >= Candidates(i + 1).BestForce Then
                    h2 = h1 - Candidates(i).ReferencePoint.Y
                    h3 = h1 - Candidates(i + 1).ReferencePoint.Y
                    ' Example: depths 3 and 6 with a deeper force of 40 give 20 if the exponent
                    ' were 1.
                    Candidates(i).BestForce = ((h2 / h3) ^ expon) * Candidates(i + 1).BestForce
                End If
            Next i

        End Sub


        ''' <summary>
        ''' Scales the spring pressures in one interval so their integral matches the force the
        ''' candidates need across it.
        ''' </summary>
        Private Sub AdjustPressuresOnInterval(ByRef iStage As Integer, ByRef iTopofInterval As Integer, ByRef iBotofInterval As Integer,
                        ByRef aoStage As WallAnalysis.WallSolver, ByRef iIsNode As Integer,
                        ByRef TopOfIteration As Integer, ByRef ShowCircleArc As Boolean, ByRef FX As Double)

            Dim PIntact, PreqTotal As Double
            Dim EL2, EL1 As Double
            ' PIntact is the force the springs give now. PreqTotal is the increase in candidate
            ' force from the top of the interval to its bottom.
            PIntact = IntegrateWallForce(iStage, aoStage, iTopofInterval, iBotofInterval, iIsNode)
            EL1 = aoStage.RES.EL(iTopofInterval)
            EL2 = aoStage.RES.EL(iBotofInterval)
            PreqTotal = NetForceBetweelElevations(EL1, EL2, TopOfIteration, aoStage)

            'Could consider doing active wedge thrust for DR_Side so as to keep top of surface from going too high
            'but would need to make method that doesn't spread active force over the entire segment, but
            'uses as much as needed in the most suitable spacings to support the top of the wedge
            If ShowCircleArc = False And FX < 0 Then
                ' A negative candidate force empties the interval. A negative required force
                ' leaves the pressures as they are.
                Call MultiplyPressuresByFactor(iStage, 0, iTopofInterval, iBotofInterval, aoStage, iIsNode, ShowCircleArc)
            ElseIf PreqTotal < 0 Then
            ElseIf iTopofInterval > TopOfIteration And ShowCircleArc = False Then
                ' Intervals below the first one first try to take the force from the previous
                ' segment. Only when that returns False are they scaled here.
                If AdjustPressuresOnSegFromPrevious(iStage, aoStage, iIsNode, iTopofInterval, iBotofInterval, PreqTotal, ShowCircleArc) Then
                ElseIf PIntact > 0 Then
                    ' Example: springs giving 20 against a required 30 give a factor of 1.5. With
                    ' no spring force, the force is spread by vertical stress instead.
                    Dim fac As Double = PreqTotal / PIntact
                    Call MultiplyPressuresByFactor(iStage, fac, iTopofInterval, iBotofInterval, aoStage, iIsNode, ShowCircleArc)
                Else
                    Call AdjustPressuresOnSegmentBySVE(iStage, PreqTotal, iTopofInterval, iBotofInterval, aoStage, iIsNode, ShowCircleArc)
                End If
            ElseIf PIntact > 0 Then
                Dim fac As Double = PreqTotal / PIntact
                Call MultiplyPressuresByFactor(iStage, fac, iTopofInterval, iBotofInterval, aoStage, iIsNode, ShowCircleArc)
            Else
                Call AdjustPressuresOnSegmentBySVE(iStage, PreqTotal, iTopofInterval, iBotofInterval, aoStage, iIsNode, ShowCircleArc)
            End If
        End Sub

        ' Displacement mode: Active Failure
        Private Sub AdjustPressuresOnIntervalActive(ByRef iStage As Integer, ByRef iTopofInterval As Integer, ByRef iBotofInterval As Integer,
                        ByRef aoStage As WallAnalysis.WallSolver, ByRef iIsNode As Integer,
                        ByRef TopOfIteration As Integer, ByRef ShowCircleArc As Boolean, ByRef FX As Double, ByRef aWall As StageListHelpers.StageSettings, ByRef aoln As SummaryTableBuilder.DesignSection,
                        ByRef dFX As Double, ByRef dFX_ratioLimit As Double)

            Dim PIntact, PRaGI, PreqTotal As Double
            Dim EL2, EL1 As Double

            ' PRaGI keeps the spring integral. For the water modes tested below, PIntact is
            ' replaced by a Rankine force computed from node stresses.
            PIntact = IntegrateWallForce(iStage, aoStage, iTopofInterval, iBotofInterval, iIsNode)
            PRaGI = PIntact
            If aWall.WaterData.Mode = BinaryResources.GetInt(3) Or aWall.WaterData.Mode = BinaryResources.GetInt(15) Or aWall.WaterData.Mode = BinaryResources.GetInt(16) Then
                PIntact = RankineActiveFromNodeToNode(iStage, aoStage, aWall, iTopofInterval, iBotofInterval, iIsNode, aoln)
            End If

            EL1 = aoStage.RES.EL(iTopofInterval)
            EL2 = aoStage.RES.EL(iBotofInterval)
            PreqTotal = NetForceBetweelElevations(EL1, EL2, TopOfIteration, aoStage)

            ' Include reserve in Rankine forces
            If aWall.WaterData.Mode = BinaryResources.GetInt(3) Or aWall.WaterData.Mode = BinaryResources.GetInt(15) Or aWall.WaterData.Mode = BinaryResources.GetInt(16) Then
                ' When the springs give more than twice the Rankine force, part of the excess is
                ' added back. Example: Rankine 10 and springs 30 give 10 plus a resource fraction
                ' of 20.
                If PRaGI > 2 * PIntact Then
                    PIntact = PIntact + BinaryResources.GetDouble(82) * (PRaGI - PIntact)
                End If
            End If

            ' Unlike AdjustPressuresOnInterval, a required force of exactly 0 also leaves the
            ' interval unchanged.
            If ShowCircleArc = False And FX < 0 Then
                Call MultiplyPressuresByFactor(iStage, 0, iTopofInterval, iBotofInterval, aoStage, iIsNode, ShowCircleArc)
            ElseIf PreqTotal <= 0 Then

            ElseIf iTopofInterval > TopOfIteration And ShowCircleArc = False Then
                If AdjustPressuresOnSegFromPrevious(iStage, aoStage, iIsNode, iTopofInterval, iBotofInterval, PreqTotal, ShowCircleArc) Then
                Else
                    Dim fac As Double
                    If PIntact > 0 Then
                        fac = PreqTotal / PIntact
                        ' dFX_ratioLimit sets the lowest allowed factor: 1 never lowers the
                        ' pressures and 0 lets them drop to the required force. Example: required
                        ' 8 against 10 gives 0.8, which becomes 1 under a limit of 1.
                        fac = Math.Max(fac, dFX_ratioLimit)
                        Call MultiplyPressuresByFactor(iStage, fac, iTopofInterval, iBotofInterval, aoStage, iIsNode, ShowCircleArc)
                    Else
                        Call AdjustPressuresOnSegmentBySVE(iStage, PreqTotal, iTopofInterval, iBotofInterval, aoStage, iIsNode, ShowCircleArc)
                    End If
                End If
            Else
                Dim fac As Double
                If PIntact > 0 Then
                    fac = PreqTotal / PIntact
                    fac = Math.Max(fac, dFX_ratioLimit)
                    Call MultiplyPressuresByFactor(iStage, fac, iTopofInterval, iBotofInterval, aoStage, iIsNode, ShowCircleArc)
                Else
                    Call AdjustPressuresOnSegmentBySVE(iStage, PreqTotal, iTopofInterval, iBotofInterval, aoStage, iIsNode, ShowCircleArc)
                End If
            End If
        End Sub


        ''' <summary>
        ''' Computes a Rankine force over an interval from at-rest values minus a water term. It
        ''' builds node pressures for the A and B positions and integrates them like
        ''' IntegrateWallForce.
        ''' </summary>
        Public Function RankineActiveFromNodeToNode(ByRef iStage As Integer, ByRef aoStage As WallAnalysis.WallSolver, ByRef aWall As StageListHelpers.StageSettings, ByRef iTopofInterval As Integer,
                                ByRef iBotofInterval As Integer, ByRef iIsNode As Integer, ByRef aoln As SummaryTableBuilder.DesignSection) As Double
            Dim SnewKa() As Double
            Dim SnewKaBOT() As Double
            Dim aWall1 As New StageListHelpers.StageSettings

            Dim Ps_ai_ok, Ps_avail_unintact, Ps_res, Fs As Double
            Dim k As Integer
            Dim Force As Double
            ReDim SnewKa(aoStage.NodeCount)
            ReDim SnewKaBOT(aoStage.NodeCount)
            Dim gwe, weh, uw As Double

            Call aWall.GetLeftRightWaterElev(gwe, weh, aoStage.RES.x)
            ' uw is the product of the first water record's Height and the project's Gap, and
            ' serves as the unit weight for the water term.
            uw = aoln.Water(0).Height * aoln.ProjectInfo.Gap
            ' An iIsNode of 0 or less uses the left water elevation, AtRestT and the active
            ' springs; otherwise the right elevation, AtRestU and the passive springs.
            If iIsNode <= 0 Then

                For k = iTopofInterval To iBotofInterval
                    ' Fs is (1 - sin x)/(1 + sin x) of the spring's VoidRatio value, so a
                    ' VoidRatio of 0 gives 1.
                    Fs = (1 - Math.Sin(aoStage.ActiveSpringsA(k).VoidRatio(iStage))) / (1 + Math.Sin(aoStage.ActiveSpringsA(k).VoidRatio(iStage)))
                    Ps_avail_unintact = (Math.Max(gwe - aoStage.RES.EL(k), 0) * uw)

                    ' The water term grows with depth below the water elevation. Example: water at
                    ' 10, node at 6 and uw 10 subtract 40. Nodes above the water lose nothing.
                    Ps_res = (aoStage.AtRestT(k, iStage)) - Ps_avail_unintact
                    SnewKa(k) = Math.Max(Ps_res * Fs - 2 * aoStage.ActiveSpringsA(k).Cohesion(iStage) * Math.Sqrt(Fs), 0)

                    Fs = (1 - Math.Sin(aoStage.ActiveSpringsB(k).VoidRatio(iStage))) / (1 + Math.Sin(aoStage.ActiveSpringsB(k).VoidRatio(iStage)))
                    SnewKaBOT(k) = Math.Max(Ps_res * Fs - 2 * aoStage.ActiveSpringsB(k).Cohesion(iStage) * Math.Sqrt(Fs), 0)

                Next

            Else

                ' This branch fills every node rather than only the interval. Only the interval's
                ' entries are used in the sum below.
                For k = 0 To aoStage.NodeCount
                    '2023 now this is Ka not KaWALL
                    Fs = (1 - Math.Sin(aoStage.PassiveSpringsA(k).VoidRatio(iStage))) / (1 + Math.Sin(aoStage.PassiveSpringsA(k).VoidRatio(iStage)))
                    Ps_avail_unintact = (Math.Max(weh - aoStage.RES.EL(k), 0) * uw)
                    Ps_res = (aoStage.AtRestU(k, iStage)) - Ps_avail_unintact
                    SnewKa(k) = Math.Max(Ps_res * Fs - 2 * aoStage.PassiveSpringsA(k).Cohesion(iStage) * Math.Sqrt(Fs), 0)

                    Fs = (1 - Math.Sin(aoStage.PassiveSpringsB(k).VoidRatio(iStage))) / (1 + Math.Sin(aoStage.PassiveSpringsB(k).VoidRatio(iStage)))
                    SnewKaBOT(k) = Math.Max(Ps_res * Fs - 2 * aoStage.PassiveSpringsB(k).Cohesion(iStage) * Math.Sqrt(Fs), 0)

                Next
            End If

            For k = iTopofInterval + 1 To iBotofInterval
                ' Each step pairs the B pressure at the upper node with the A pressure at the
                ' lower node, as in IntegrateWallForce.
                Ps_ai_ok = ((aoStage.RES.EL(k - 1) - aoStage.RES.EL(k)) * (SnewKaBOT(k - 1) + SnewKa(k))) / 2
                Force += Ps_ai_ok
            Next

            Return Force

        End Function

        Public Function NetForceBetweelElevations(ByRef EL1 As Double, ByRef EL2 As Double, ByRef TopOfIteration As Integer, ByRef aoStage As WallAnalysis.WallSolver) As Double
            'This function returns the SVE mobilized between the two elevations provided EL1>EL2
            Dim F1, F2 As Double

            ' Both forces are read from the same depth-force curve anchored at TopOfIteration, so
            ' the difference is the force gained between EL1 and the lower EL2.
            F1 = ForceAtElevation(EL1, TopOfIteration, aoStage)
            F2 = ForceAtElevation(EL2, TopOfIteration, aoStage)

            ' Example: with candidate forces of 10 at EL1 and 30 at EL2, the interval must carry
            ' 20. The result is negative when force falls with depth.
            NetForceBetweelElevations = F2 - F1

        End Function

        Public Function ForceAtElevation(ByRef Elref As Double, ByRef TopOfIteration As Integer, ByRef aoStage As WallAnalysis.WallSolver) As Double

            Dim ielref As Integer
            Dim j, n As Integer
            Dim FXtot As Double
            Dim Ztot() As Double
            Dim Ftot() As Double

            ' The curve has one point per candidate plus a starting point of zero force at zero
            ' depth, so elevations above the first candidate read a share of its force.
            n = Candidates.GetUpperBound(0) + 1
            ReDim Ztot(n) : ReDim Ftot(n)
            Ztot(0) = 0 : Ftot(0) = 0
            For ielref = 1 To n
                j = ielref - 1
                ' Depths are measured down from node TopOfIteration, matching the distance FXtot
                ' below.
                Ztot(ielref) = aoStage.RES.EL(TopOfIteration) - Candidates(j).ReferencePoint.Y
                Ftot(ielref) = Candidates(j).BestForce
            Next ielref

            ' Find_VALatX reads the curve at this depth and writes the result straight into the
            ' function's return value.
            FXtot = aoStage.RES.EL(TopOfIteration) - Elref
            'Find FX at that elevation

            Call GeometryHelpers.Find_VALatX(Ztot, Ftot, FXtot, ForceAtElevation, 0)

        End Function


    End Class
End Module
