Partial Module WallAnalysis2
    Partial Public Class ActiveSurfaceAnalyzer
        Inherits SlopeStability2.SlopeAnalysis

        ''' <summary>
        ''' Returns the passive surface with the lowest passive force found across three phases run
        ''' in order: the stage's stored surface, a grid of passive-wedge trials, then a list of
        ''' exploration surfaces. KQ_stg carries the lowest force so far from phase to phase. A
        ''' candidate replaces it only when EvaluatePassiveForce gives a non-NaN value below it.
        ''' B_break decides whether the grid and exploration phases run, and it is reset after each
        ''' improvement. An exception escaping the inner handlers discards everything found and
        ''' returns Nothing.
        ''' </summary>
        Private Function FindInitialPassiveSurfaceForPSOEnhanced(ByRef SLTN As Integer, ByRef D As SummaryTableBuilder.DesignSection, ByRef Window As SoilCodeDefaults.SoilCodeSet, ByRef ND As BoringHelpers.Boring, ByRef LND As List(Of EarthPressure.SoilLayer2), ByRef B As SlopeStability2.SlopeSearchSettings, ByRef StageIDencounteredISsliceCrack As Integer, ByRef KetQuaFormat As Integer, ByRef ZTOP() As Double, ByRef Q() As Double, ByRef KHCR As Boolean, ByRef Htu As Double, ByRef HTUW As Double, ByRef SurfaceLsIsFixed As Boolean, ByRef StageID As Integer, ByRef dlMgr As CountryLookup.ProjectModel, ByRef Textbox As TextBox) As SurfaceLineModule.SurfaceLine
            Try
                ' Stays Nothing unless a fixed surface is accepted or some trial beats the
                ' starting force.
                FindInitialPassiveSurfaceForPSOEnhanced = Nothing
                ' Lowest passive force so far, seeded from BinaryResources. Every later candidate
                ' must come in below it to be kept.
                Dim KQ_stg As Double = BinaryResources.GetDouble(320)
                Dim B_break As Boolean = (BinaryResources.GetInt(1) And &HFF) <> 0
                ' RTFind is handed unchanged to every EvaluatePassiveForce call below. It is
                ' picked by comparing StageID with a threshold read from BinaryResources.
                Dim RTFind As Boolean = BinaryResources.GetInt(1) <> 0
                If StageID > BinaryResources.GetInt(1) Then
                    RTFind = BinaryResources.GetInt(0) <> 0
                End If

                ' The stored surface is used only when SurfaceLsIsFixed is set and the list entry
                ' exists. AndAlso keeps the list lookup from running when the flag is off.
                If SurfaceLsIsFixed AndAlso D.Walls(BinaryResources.GetInt(1)).Stages(SLTN).SurfaceLineList(BinaryResources.GetInt(1)) IsNot Nothing Then
                    Dim FixedForce As Double = EvaluatePassiveForce(SLTN, D, Window, ND, LND, B, D.Walls(BinaryResources.GetInt(1)).Stages(SLTN).SurfaceLineList(BinaryResources.GetInt(1)), StageIDencounteredISsliceCrack, KetQuaFormat, ZTOP, Q, KHCR, Htu, HTUW, BinaryResources.GetInt(1) <> 0, RTFind, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, BinaryResources.GetDouble(9) - RC_Side, dlMgr)
                    ' A NaN force leaves the stored surface unused, and KQ_stg keeps its seed
                    ' value.
                    If Not Double.IsNaN(FixedForce) Then
                        FindInitialPassiveSurfaceForPSOEnhanced = New SurfaceLineModule.SurfaceLine
                        ' The result is a new SurfaceLine filled through Copy, so the returned
                        ' object is a different instance from the stage's list entry.
                        D.Walls(BinaryResources.GetInt(1)).Stages(SLTN).SurfaceLineList(BinaryResources.GetInt(1)).Copy(D.Walls(BinaryResources.GetInt(1)).Stages(SLTN).SurfaceLineList(BinaryResources.GetInt(1)), FindInitialPassiveSurfaceForPSOEnhanced)
                        ' The fixed surface's force replaces the seed even if it is higher, so
                        ' later trials must beat this surface rather than the seed.
                        KQ_stg = FixedForce
                        ' B_break is reset from BinaryResources after accepting the fixed surface.
                        ' That decides whether the grid and exploration phases still run.
                        B_break = (BinaryResources.GetInt(0) And &HFF) <> 0
                        Dim FixedText As String = TextDecoder.Decode("", 61395) & CStr(Math.Round(KQ_stg, BinaryResources.GetInt(2))) & D.ProjectInfo.b
                        UnitConversions.Update_TXTbox(Textbox, FixedText)
                    End If
                End If

                If Not B_break Then
                    ' The grid count and the segment count come from BinaryResources. nPoints
                    ' keeps AUTO_nP minus an offset from dropping below a floor.
                    Dim GridCount As Integer = BinaryResources.GetInt(19)
                    Dim nPoints As Integer = Math.Max(BinaryResources.GetInt(2), B.AUTO_nP - BinaryResources.GetInt(0))
                    Dim StepLeft As Double
                    Dim StepRight As Double
                    ' At or below the stage threshold, only the start X walks the left range while
                    ' the end stays at AUTO_XRmax. Above it, the start stays at AUTO_XLmax and the
                    ' end walks the right range. For example, if the grid count were 5 with
                    ' AUTO_XLmin 0 and AUTO_XLmax 10, StepLeft is 2 and the starts are 0 + 2·iL.
                    If StageID <= BinaryResources.GetInt(1) Then
                        StepLeft = (B.AUTO_XLmax - B.AUTO_XLmin) / GridCount
                        StepRight = BinaryResources.GetDouble(8)
                    Else
                        StepLeft = BinaryResources.GetDouble(8)
                        StepRight = (B.AUTO_XRmax - B.AUTO_XRmin) / GridCount
                    End If
                    For iL As Integer = BinaryResources.GetInt(1) To GridCount
                        For iR As Integer = BinaryResources.GetInt(1) To GridCount
                            ' Each trial has its own handler, so a failing trial is skipped and
                            ' the grid keeps going.
                            Try
                                Dim XStart As Double
                                Dim XEnd As Double
                                If StageID <= BinaryResources.GetInt(1) Then
                                    XStart = B.AUTO_XLmin + StepLeft * iL
                                    XEnd = B.AUTO_XRmax
                                Else
                                    XStart = B.AUTO_XLmax
                                    XEnd = B.AUTO_XRmin + StepRight * iR
                                End If
                                Dim TrialSurface As New SurfaceLineModule.SurfaceLine
                                ' Generation must succeed before the angle-limit check runs, and
                                ' both must pass before the comparatively costly force evaluation.
                                If GenerateReasonableTrialCustomSurfacePassiveWedge(SLTN, D, XStart, XEnd, TrialSurface, nPoints, StageID, Window, ND, LND, B, BinaryResources.GetInt(1) <> 0, dlMgr) AndAlso SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(TrialSurface, ZTOP, Q, B) Then
                                    Dim RTP As Double = EvaluatePassiveForce(SLTN, D, Window, ND, LND, B, TrialSurface, StageIDencounteredISsliceCrack, KetQuaFormat, ZTOP, Q, KHCR, Htu, HTUW, BinaryResources.GetInt(1) <> 0, RTFind, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, BinaryResources.GetDouble(9) - RC_Side, dlMgr)
                                    ' Lower is better here: the search looks for the passive
                                    ' surface giving the smallest force.
                                    If Not Double.IsNaN(RTP) AndAlso RTP < KQ_stg Then
                                        KQ_stg = RTP
                                        ' The result object is created on the first improvement
                                        ' when no fixed surface was accepted. Later improvements
                                        ' overwrite it through Copy.
                                        If FindInitialPassiveSurfaceForPSOEnhanced Is Nothing Then FindInitialPassiveSurfaceForPSOEnhanced = New SurfaceLineModule.SurfaceLine
                                        TrialSurface.Copy(TrialSurface, FindInitialPassiveSurfaceForPSOEnhanced)
                                        ' After an improvement, B_break is set from
                                        ' BinaryResources. That controls the report below and
                                        ' whether the exploration phase runs.
                                        B_break = (BinaryResources.GetInt(0) And &HFF) <> 0
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    Next
                    ' The grid phase reports its best force to the text box once, after the whole
                    ' grid, and only when B_break is set.
                    If B_break Then
                        Dim SNNumber As String = TextDecoder.Decode("The maximum passive force in PSO Enhanced trials for surface ", 59310) & CStr(Math.Round(KQ_stg, BinaryResources.GetInt(2))) & D.ProjectInfo.b
                        UnitConversions.Update_TXTbox(Textbox, SNNumber)
                    End If
                End If

                ' Exploration phase: surfaces come ready-made from
                ' GenerateExplorationSurfacesForForceAnalysis. They only need the angle check and
                ' a force below the current best.
                If B_break Then
                    Dim tbl As New List(Of SurfaceLineModule.SurfaceLine)
                    Dim SoNP As Integer
                    Dim isTrial As Integer

                    ' The isTrial code passed to the exploration generator depends on which side
                    ' is active.
                    If Me.ActiveSide = BinaryResources.GetInt(0) Then
                        isTrial = BinaryResources.GetInt(17)
                    Else
                        isTrial = BinaryResources.GetInt(23)
                    End If
                    ' Uses the same floored segment count as the grid phase, so grid and
                    ' exploration surfaces have comparable resolution.
                    SoNP = Math.Max(BinaryResources.GetInt(2), B.AUTO_nP - BinaryResources.GetInt(0))

                    GenerateExplorationSurfacesForForceAnalysis(B, D, SLTN, StageID, Window, ND, LND, dlMgr, SoNP, tbl, isTrial, ZTOP, Q)
                    For Each qa As SurfaceLineModule.SurfaceLine In tbl
                        Try
                            If SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(qa, ZTOP, Q, B) Then
                                Dim RTP As Double = EvaluatePassiveForce(SLTN, D, Window, ND, LND, B, qa, StageIDencounteredISsliceCrack, KetQuaFormat, ZTOP, Q, KHCR, Htu, HTUW, BinaryResources.GetInt(1) <> 0, RTFind, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, BinaryResources.GetDouble(9) - RC_Side, dlMgr)
                                If Not Double.IsNaN(RTP) AndAlso RTP < KQ_stg Then
                                    KQ_stg = RTP
                                    ' Each improvement overwrites the result and is reported at
                                    ' once, unlike the grid phase, which reports once at the end.
                                    qa.Copy(qa, FindInitialPassiveSurfaceForPSOEnhanced)
                                    Dim SNNumber As String = TextDecoder.Decode("The maximum passive force in PSO Enhanced trials for surface ", 62910) & CStr(Math.Round(KQ_stg, BinaryResources.GetInt(2))) & D.ProjectInfo.b
                                    UnitConversions.Update_TXTbox(Textbox, SNNumber)
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End If

            Catch ex As Exception
                ' Any unhandled failure returns Nothing, even if a surface was already found.
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Builds the particle array for the active-force swarm. Each particle gets an index,
        ''' flags, a starting value, a surface, a random velocity and a personal-best copy of its
        ''' surface. Particle 0 is an exact copy of Input_ForceStart_Surface when one is given. The
        ''' others come from GenerateRandomActiveSurface, which scales that start surface for scale
        ''' particles. Scale particles with a start surface also carry a ScaleSurface, a ScaleFactor
        ''' and a ScaleVelocity. The return value is one BinaryResources flag on completion and
        ''' another on failure.
        ''' </summary>
        Private Function InitializeActiveForceSwarm(ByRef SLTN As Integer, ByRef D As SummaryTableBuilder.DesignSection, ByRef Window As SoilCodeDefaults.SoilCodeSet, ByRef ND As BoringHelpers.Boring, ByRef LND As List(Of EarthPressure.SoilLayer2), ByRef B As SlopeStability2.SlopeSearchSettings, ByRef StageIDencounteredISsliceCrack As Integer, ByRef KetQuaFormat As Integer, ByRef ZTOP() As Double, ByRef Q() As Double, ByRef KHCR As Boolean, ByRef Htu As Double, ByRef HTUW As Double, ByRef B_DetectPhatho As Boolean, ByRef tmpPasPsi As FileUtilities.LogFile, ByRef At_Start_of_Optimizing As Boolean, ByRef dlMgr As CountryLookup.ProjectModel, ByRef Input_ForceStart_Surface As SurfaceLineModule.SurfaceLine) As Boolean
            Try
                ' The array upper bound is ParticleCount less an offset from BinaryResources. The
                ' loop below runs to the same bound, so every slot gets a particle.
                ReDim Me.Particles(0 To (Me._swarmSettings.ParticleCount - BinaryResources.GetInt(0)))
                ' CInt rounds the product to the nearest integer, halves to even. With 20
                ' particles and ScaleTarget 0.3 this gives 6, so particles with index below 6 are
                ' scale particles.
                Dim TrialsIsExploredSurface As Integer = CInt(Me._swarmSettings.ParticleCount * Me._swarmSettings.ScaleTarget)
                For i As Integer = BinaryResources.GetInt(1) To Me._swarmSettings.ParticleCount - BinaryResources.GetInt(0)
                    Me.Particles(i) = New LayerSlice()
                    Me.Particles(i).SurfaceIndex = i
                    Me.Particles(i).IsValid = BinaryResources.GetInt(1) <> 0
                    ' Current and personal-best values start at the same BinaryResources value, so
                    ' a particle's first real evaluation is compared against it.
                    Me.Particles(i).CurrentValue = BinaryResources.GetDouble(676)
                    Me.Particles(i).PersonalBestValue = BinaryResources.GetDouble(676)
                    Me.Particles(i).NoImprovementCount = BinaryResources.GetInt(1)
                    Me.Particles(i).IsFlagged = BinaryResources.GetInt(1) <> 0
                    Me.Particles(i).IsScaleParticle = (i < TrialsIsExploredSurface)
                    ' Index 0 is tested literally: the first particle keeps the given start
                    ' surface unscaled as a reference member of the swarm.
                    If i = 0 AndAlso Input_ForceStart_Surface IsNot Nothing Then
                        Me.Particles(i).Surface = New SurfaceLineModule.SurfaceLine()
                        Input_ForceStart_Surface.Copy(Input_ForceStart_Surface, Me.Particles(i).Surface)
                    Else
                        ' IsScaleParticle is passed as UseForceStartNodes. Scale particles
                        ' therefore get a randomly scaled copy of the start surface, while the
                        ' others get a freshly generated random surface.
                        Me.Particles(i).Surface = GenerateRandomActiveSurface(B, ZTOP, Q, Me.Particles(i).IsScaleParticle, Input_ForceStart_Surface, D, SLTN, Window, ND, LND, dlMgr)
                    End If
                    ' The velocity line has one random offset per surface point, built to the same
                    ' upper bound as the surface.
                    Me.Particles(i).Velocity = InitializeSurfaceVelocity(Me.Particles(i).Surface, B)

                    Me.Particles(i).PersonalBest = New SurfaceLineModule.SurfaceLine
                    ' The personal best starts as a copy of the particle's own starting surface.
                    Me.Particles(i).Surface.Copy(Me.Particles(i).Surface, Me.Particles(i).PersonalBest)
                    If Me.Particles(i).IsScaleParticle AndAlso Input_ForceStart_Surface IsNot Nothing Then
                        Me.Particles(i).ScaleSurface = New SurfaceLineModule.SurfaceLine()
                        Input_ForceStart_Surface.Copy(Input_ForceStart_Surface, Me.Particles(i).ScaleSurface)
                        ' The scale factor is a random draw within a range set by BinaryResources.
                        ' The scale velocity is centred by subtracting a BinaryResources offset
                        ' from NextDouble, then multiplied by a BinaryResources scale.
                        Me.Particles(i).ScaleFactor = BinaryResources.GetDouble(248) + Me._random.NextDouble() * BinaryResources.GetDouble(16)
                        Me.Particles(i).ScaleVelocity = (Me._random.NextDouble() - BinaryResources.GetDouble(17)) * BinaryResources.GetDouble(456)
                    End If

                Next
                Return BinaryResources.GetInt(0) <> 0
            Catch ex As System.Exception
                Return BinaryResources.GetInt(1) <> 0
            End Try
        End Function
        ''' <summary>
        ''' Makes one starting surface for an active particle. It either scales a copy of the start
        ''' surface about its anchor end, or tries a bounded number of random spans through
        ''' GenerateReasonableTrialCustomSurface. The first trial that passes the angle check and
        ''' IsSurfaceBelowGround is kept. Otherwise the straight fallback surface is used. The side
        ''' comes from the DR_Side member, not a parameter.
        ''' </summary>
        Private Function GenerateRandomActiveSurface(ByRef B As SlopeStability2.SlopeSearchSettings, ByRef ZTOP() As Double, ByRef Q() As Double, ByRef UseForceStartNodes As Boolean, ByRef Input_ForceStart_Surface As SurfaceLineModule.SurfaceLine, ByRef D As SummaryTableBuilder.DesignSection, ByRef SLTN As Integer, ByRef Window As SoilCodeDefaults.SoilCodeSet, ByRef ND As BoringHelpers.Boring, ByRef LND As List(Of EarthPressure.SoilLayer2), ByRef dlMgr As CountryLookup.ProjectModel) As SurfaceLineModule.SurfaceLine
            Try
                Dim DD As New SurfaceLineModule.SurfaceLine
                Dim tbl0 As Integer
                ' The segment count is AUTO_nP floored at a BinaryResources value. The exception
                ' path below recomputes the same floor.
                tbl0 = Math.Max(BinaryResources.GetInt(21), B.AUTO_nP)
                If UseForceStartNodes AndAlso Input_ForceStart_Surface IsNot Nothing Then
                    Input_ForceStart_Surface.Copy(Input_ForceStart_Surface, DD)
                    ' The scale step is a random draw within a BinaryResources range.
                    Dim ShiftStep As Double = BinaryResources.GetDouble(247) + Me._random.NextDouble() * BinaryResources.GetDouble(82)
                    ApplyRandomScaleConstrained(DD, ShiftStep, DR_Side, B)
                Else
                    ' Found is rewritten on every attempt. After the loop, it is left set only
                    ' when the loop ended through Exit For.
                    Dim Found As Boolean = (BinaryResources.GetInt(1) And &HFF) <> 0
                    For k As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(42)
                        Try
                            Dim XLmin As Double
                            Dim XLmax As Double
                            ' The side picks which end is randomised. For example, with AUTO_XLmin
                            ' 2, AUTO_XLmax 6 and NextDouble 0.25, the start is 2 + 0.25·4 = 3 and
                            ' the end is AUTO_XRmax.
                            If DR_Side <= BinaryResources.GetInt(1) Then
                                XLmin = B.AUTO_XLmin + Me._random.NextDouble() * (B.AUTO_XLmax - B.AUTO_XLmin)
                                XLmax = B.AUTO_XRmax
                            Else
                                XLmin = B.AUTO_XLmax
                                XLmax = B.AUTO_XRmin + Me._random.NextDouble() * (B.AUTO_XRmax - B.AUTO_XRmin)
                            End If
                            ' DD is reused across attempts, and each call lays new points into it.
                            Found = GenerateReasonableTrialCustomSurface(SLTN, D, XLmin, XLmax, DD, tbl0, DR_Side, Window, ND, LND, B, BinaryResources.GetInt(1) <> 0, dlMgr)
                            If Found AndAlso SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(DD, ZTOP, Q, B) Then
                                ' Exit For leaves Found as set by the generator. Any other outcome
                                ' resets Found, so running out of attempts falls through to the
                                ' fallback.
                                If IsSurfaceBelowGround(DD, ZTOP, Q) Then Exit For
                                Found = (BinaryResources.GetInt(1) And &HFF) <> 0
                            Else
                                Found = (BinaryResources.GetInt(1) And &HFF) <> 0
                            End If
                        Catch ex As System.Exception
                            Found = (BinaryResources.GetInt(1) And &HFF) <> 0
                        End Try
                    Next
                    ' Used when every attempt failed generation, the angle check or the ground
                    ' check.
                    If Not Found Then DD = CreateFallbackActiveSurface(B, ZTOP, Q, DR_Side, tbl0)
                End If
                Return DD
            Catch ex As System.Exception
                ' On failure, returns the straight fallback surface built with the same
                ' segment-count floor.
                Return CreateFallbackActiveSurface(B, ZTOP, Q, DR_Side, Math.Max(BinaryResources.GetInt(21), B.AUTO_nP))
            End Try
        End Function
        ''' <summary>
        ''' Scales a surface about one end point by ShiftStep: each other point keeps its direction
        ''' from the anchor, and its distance is multiplied. For example, anchor (10, 0), point (4,
        ''' −3) and step 1.5 give (1, −4.5). The side decides whether the anchor is the first-index
        ''' point or the last point NP. Afterwards, the anchor's X is pinned to the matching search
        ''' bound.
        ''' </summary>
        Private Sub ApplyRandomScaleConstrained(ByRef Input_surface As SurfaceLineModule.SurfaceLine, ByRef ShiftStep As Double, ByRef DR_Side As Integer, ByRef B As SlopeStability2.SlopeSearchSettings)
            Try
                If Input_surface Is Nothing Then Exit Sub
                ' NP is the upper bound of the Points array. Surfaces with too few points are left
                ' as they are.
                Dim NP As Integer = Input_surface.Points.GetUpperBound(BinaryResources.GetInt(1))
                If NP < BinaryResources.GetInt(0) Then Exit Sub

                ' Above the side threshold, the anchor is the first-index point; otherwise it is
                ' the last point NP.
                Dim isActive As Integer = If(DR_Side > BinaryResources.GetInt(1), BinaryResources.GetInt(1), NP)

                Dim xAnchor As Double = Input_surface.Points(isActive).X
                Dim yAnchor As Double = Input_surface.Points(isActive).Y

                For i As Integer = BinaryResources.GetInt(1) To NP
                    ' The anchor is skipped, so it keeps its position through the scaling.
                    If i <> isActive Then

                        Dim dx As Double = Input_surface.Points(i).X - xAnchor
                        Dim dy As Double = Input_surface.Points(i).Y - yAnchor
                        Input_surface.Points(i).X = xAnchor + dx * ShiftStep
                        Input_surface.Points(i).Y = yAnchor + dy * ShiftStep

                    End If
                Next

                ' The pinned point is the anchor itself. Its X moves to AUTO_XLmax or AUTO_XRmax
                ' while its Y is kept, and the scaled points are not shifted with it.
                If DR_Side > BinaryResources.GetInt(1) Then
                    Input_surface.Points(BinaryResources.GetInt(1)).X = B.AUTO_XLmax
                Else
                    Input_surface.Points(NP).X = B.AUTO_XRmax
                End If

            Catch ex As System.Exception

            End Try
        End Sub

        ''' <summary>
        ''' Passive counterpart of GenerateRandomActiveSurface. It takes the side as a parameter and
        ''' uses a segment-count floor of the same form as the passive grid. Trials are built with
        ''' GenerateReasonableTrialCustomSurfacePassiveWedge, and CreateFallbackPassiveSurface is
        ''' the last resort.
        ''' </summary>
        Private Function GenerateRandomPassiveSurface(ByRef B As SlopeStability2.SlopeSearchSettings, ByRef ZTOP() As Double, ByRef Q() As Double, ByRef UseForceStartNodes As Boolean, ByRef Input_ForceStart_Surface As SurfaceLineModule.SurfaceLine, ByRef DR_Side As Integer, ByRef D As SummaryTableBuilder.DesignSection, ByRef SLTN As Integer, ByRef Window As SoilCodeDefaults.SoilCodeSet, ByRef ND As BoringHelpers.Boring, ByRef LND As List(Of EarthPressure.SoilLayer2), ByRef dlMgr As CountryLookup.ProjectModel) As SurfaceLineModule.SurfaceLine
            Try
                Dim DD As New SurfaceLineModule.SurfaceLine
                Dim tbl0 As Integer
                ' The same floor as nPoints in the passive grid search, so random and grid passive
                ' surfaces share resolution.
                tbl0 = Math.Max(BinaryResources.GetInt(2), B.AUTO_nP - BinaryResources.GetInt(0))
                If UseForceStartNodes AndAlso Input_ForceStart_Surface IsNot Nothing Then
                    Input_ForceStart_Surface.Copy(Input_ForceStart_Surface, DD)
                    Dim ShiftStep As Double = BinaryResources.GetDouble(247) + Me._random.NextDouble() * BinaryResources.GetDouble(82)
                    ApplyRandomScaleConstrained(DD, ShiftStep, DR_Side, B)
                Else
                    Dim Found As Boolean = (BinaryResources.GetInt(1) And &HFF) <> 0
                    For k As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(42)
                        Try
                            Dim XLmin As Double
                            Dim XLmax As Double
                            If DR_Side <= BinaryResources.GetInt(1) Then
                                XLmin = B.AUTO_XLmin + Me._random.NextDouble() * (B.AUTO_XLmax - B.AUTO_XLmin)
                                XLmax = B.AUTO_XRmax
                            Else
                                XLmin = B.AUTO_XLmax
                                XLmax = B.AUTO_XRmin + Me._random.NextDouble() * (B.AUTO_XRmax - B.AUTO_XRmin)
                            End If
                            ' Builds a flatter passive wedge rather than the curved surface used
                            ' on the active side.
                            Found = GenerateReasonableTrialCustomSurfacePassiveWedge(SLTN, D, XLmin, XLmax, DD, tbl0, DR_Side, Window, ND, LND, B, BinaryResources.GetInt(1) <> 0, dlMgr)
                            If Found AndAlso SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(DD, ZTOP, Q, B) Then
                                If IsSurfaceBelowGround(DD, ZTOP, Q) Then Exit For
                                Found = (BinaryResources.GetInt(1) And &HFF) <> 0
                            Else
                                Found = (BinaryResources.GetInt(1) And &HFF) <> 0
                            End If
                        Catch ex As System.Exception
                            Found = (BinaryResources.GetInt(1) And &HFF) <> 0
                        End Try
                    Next
                    ' Used when no attempt passed generation, the angle check and the ground
                    ' check.
                    If Not Found Then DD = CreateFallbackPassiveSurface(B, ZTOP, Q, DR_Side, tbl0)
                End If
                Return DD
            Catch ex As System.Exception
                Return CreateFallbackPassiveSurface(B, ZTOP, Q, DR_Side, Math.Max(BinaryResources.GetInt(2), B.AUTO_nP - BinaryResources.GetInt(0)))
            End Try
        End Function
        ''' <summary>
        ''' Returns one BinaryResources flag when every point lies at or below the ground line
        ''' interpolated from ZTOP and Q. A point exactly on the ground counts as below. The other
        ''' flag is returned at the first point above ground, on any null argument, or on an
        ''' exception.
        ''' </summary>
        Private Function IsSurfaceBelowGround(ByRef pA As SurfaceLineModule.SurfaceLine, ByRef ZTOP() As Double, ByRef Q() As Double) As Boolean
            Try
                If pA Is Nothing OrElse ZTOP Is Nothing OrElse Q Is Nothing Then Return BinaryResources.GetInt(1) <> 0
                ' Every point is tested, ends included, so a surface starting or ending above the
                ' ground line fails.
                For i As Integer = BinaryResources.GetInt(1) To pA.Points.GetUpperBound(BinaryResources.GetInt(1))
                    Dim groundY As Double = InterpolateGroundElevation(pA.Points(i).X, ZTOP, Q)
                    If pA.Points(i).Y > groundY Then Return BinaryResources.GetInt(1) <> 0
                Next
                Return BinaryResources.GetInt(0) <> 0
            Catch ex As System.Exception
                Return BinaryResources.GetInt(1) <> 0
            End Try
        End Function
        ''' <summary>
        ''' Builds a plain fallback passive surface of tbl0 segments. X is spread evenly between the
        ''' search bounds for the side, and Y lies below the interpolated ground. The depth is a
        ''' BinaryResources value plus an extra that grows with the point index. Returns Nothing on
        ''' failure.
        ''' </summary>
        Private Function CreateFallbackPassiveSurface(ByRef B As SlopeStability2.SlopeSearchSettings, ByRef ZTOP() As Double, ByRef Q() As Double, ByRef DR_Side As Integer, ByRef tbl0 As Integer) As SurfaceLineModule.SurfaceLine
            Try
                Dim DD As New SurfaceLineModule.SurfaceLine
                ' The array bound tbl0 gives indices 0 to tbl0, that is, tbl0 + 1 points.
                DD.Points = New GraphDrawing2.DataPoint(tbl0) {}
                For i As Integer = BinaryResources.GetInt(1) To tbl0
                    DD.Points(i) = New GraphDrawing2.DataPoint()
                    Dim alpha As Double
                    If DR_Side <= BinaryResources.GetInt(1) Then
                        ' alpha runs from 0 to 1 along the index. For example, with tbl0 10 and i
                        ' 5, alpha is 0.5 and X is midway between AUTO_XLmin and AUTO_XRmax.
                        alpha = CType(i, Double) / CType(tbl0, Double)
                        DD.Points(i).X = B.AUTO_XLmin + alpha * (B.AUTO_XRmax - B.AUTO_XLmin)
                        ' Sets the last X exactly to the bound, so floating-point error in
                        ' alpha·span cannot leave it short.
                        If i = tbl0 Then DD.Points(i).X = B.AUTO_XRmax
                    Else
                        alpha = CType(i, Double) / CType(tbl0, Double)
                        ' On the other side the span runs from AUTO_XLmax to AUTO_XRmax instead.
                        DD.Points(i).X = B.AUTO_XLmax + alpha * (B.AUTO_XRmax - B.AUTO_XLmax)
                        If i = 0 Then DD.Points(i).X = B.AUTO_XLmax
                    End If
                    Dim groundY As Double = InterpolateGroundElevation(DD.Points(i).X, ZTOP, Q)
                    ' Depth below ground grows by a BinaryResources multiple of the index, so the
                    ' surface deepens point by point along its length.
                    DD.Points(i).Y = groundY - BinaryResources.GetDouble(85) - CType(i * BinaryResources.GetInt(3), Double)
                Next
                Return DD
            Catch ex As System.Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Active fallback with the same layout as the passive one. Only the base depth and the
        ''' per-index depth multiple differ, both read from BinaryResources.
        ''' </summary>
        Private Function CreateFallbackActiveSurface(ByRef B As SlopeStability2.SlopeSearchSettings, ByRef ZTOP() As Double, ByRef Q() As Double, ByRef DR_Side As Integer, ByRef tbl0 As Integer) As SurfaceLineModule.SurfaceLine
            Try
                Dim DD As New SurfaceLineModule.SurfaceLine
                DD.Points = New GraphDrawing2.DataPoint(tbl0) {}
                For i As Integer = BinaryResources.GetInt(1) To tbl0
                    DD.Points(i) = New GraphDrawing2.DataPoint()
                    Dim alpha As Double
                    If DR_Side <= BinaryResources.GetInt(1) Then
                        alpha = CType(i, Double) / CType(tbl0, Double)
                        DD.Points(i).X = B.AUTO_XLmin + alpha * (B.AUTO_XRmax - B.AUTO_XLmin)
                        If i = tbl0 Then DD.Points(i).X = B.AUTO_XRmax
                    Else
                        alpha = CType(i, Double) / CType(tbl0, Double)
                        DD.Points(i).X = B.AUTO_XLmax + alpha * (B.AUTO_XRmax - B.AUTO_XLmax)
                        If i = 0 Then DD.Points(i).X = B.AUTO_XLmax
                    End If
                    Dim groundY As Double = InterpolateGroundElevation(DD.Points(i).X, ZTOP, Q)
                    ' The per-index extra depth uses a different BinaryResources multiple from the
                    ' passive fallback.
                    DD.Points(i).Y = groundY - BinaryResources.GetDouble(60) - CType(i * BinaryResources.GetInt(0), Double)
                Next
                Return DD
            Catch ex As System.Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Builds the passive swarm the same way as the active one. It differs in three ways: it
        ''' starts particle values from the same BinaryResources seed as KQ_stg, reads IsFlagged
        ''' from another BinaryResources value, and gets surfaces from GenerateRandomPassiveSurface
        ''' with SideIndex as the side.
        ''' </summary>
        Private Function InitializePassiveForceSwarm(ByRef SLTN As Integer, ByRef D As SummaryTableBuilder.DesignSection, ByRef Window As SoilCodeDefaults.SoilCodeSet, ByRef ND As BoringHelpers.Boring, ByRef LND As List(Of EarthPressure.SoilLayer2), ByRef B As SlopeStability2.SlopeSearchSettings, ByRef StageIDencounteredISsliceCrack As Integer, ByRef KetQuaFormat As Integer, ByRef ZTOP() As Double, ByRef Q() As Double, ByRef KHCR As Boolean, ByRef Htu As Double, ByRef HTUW As Double, ByRef B_DetectPhatho As Boolean, ByRef tmpPasPsi As FileUtilities.LogFile, ByRef At_Start_of_Optimizing As Boolean, ByRef dlMgr As CountryLookup.ProjectModel, ByRef Input_ForceStart_Surface As SurfaceLineModule.SurfaceLine) As Boolean
            Try
                ReDim Me.Particles(0 To (Me._swarmSettings.ParticleCount - BinaryResources.GetInt(0)))
                Dim TrialsIsExploredSurface As Integer = CInt(Me._swarmSettings.ParticleCount * Me._swarmSettings.ScaleTarget)
                For i As Integer = BinaryResources.GetInt(1) To Me._swarmSettings.ParticleCount - BinaryResources.GetInt(0)
                    Me.Particles(i) = New LayerSlice()
                    Me.Particles(i).SurfaceIndex = i
                    Me.Particles(i).IsValid = BinaryResources.GetInt(1) <> 0
                    ' Using the same seed as the passive surface search means any evaluated
                    ' passive force below it counts as an improvement.
                    Me.Particles(i).CurrentValue = BinaryResources.GetDouble(320)
                    Me.Particles(i).PersonalBestValue = BinaryResources.GetDouble(320)
                    Me.Particles(i).NoImprovementCount = BinaryResources.GetInt(1)
                    Me.Particles(i).IsFlagged = BinaryResources.GetInt(0) <> 0
                    Me.Particles(i).IsScaleParticle = (i < TrialsIsExploredSurface)
                    If i = 0 AndAlso Input_ForceStart_Surface IsNot Nothing Then
                        Me.Particles(i).Surface = New SurfaceLineModule.SurfaceLine()
                        Input_ForceStart_Surface.Copy(Input_ForceStart_Surface, Me.Particles(i).Surface)
                    Else
                        ' SideIndex is passed as the side, while the active initializer relies on
                        ' the DR_Side member inside its generator.
                        Me.Particles(i).Surface = GenerateRandomPassiveSurface(B, ZTOP, Q, Me.Particles(i).IsScaleParticle, Input_ForceStart_Surface, Me.SideIndex, D, SLTN, Window, ND, LND, dlMgr)
                    End If
                    Me.Particles(i).Velocity = InitializeSurfaceVelocity(Me.Particles(i).Surface, B)

                    Me.Particles(i).PersonalBest = New SurfaceLineModule.SurfaceLine
                    Me.Particles(i).Surface.Copy(Me.Particles(i).Surface, Me.Particles(i).PersonalBest)
                    If Me.Particles(i).IsScaleParticle AndAlso Input_ForceStart_Surface IsNot Nothing Then
                        Me.Particles(i).ScaleSurface = New SurfaceLineModule.SurfaceLine()
                        Input_ForceStart_Surface.Copy(Input_ForceStart_Surface, Me.Particles(i).ScaleSurface)
                        Me.Particles(i).ScaleFactor = BinaryResources.GetDouble(248) + Me._random.NextDouble() * BinaryResources.GetDouble(16)
                        Me.Particles(i).ScaleVelocity = (Me._random.NextDouble() - BinaryResources.GetDouble(17)) * BinaryResources.GetDouble(456)
                    End If
                Next
                Return BinaryResources.GetInt(0) <> 0
            Catch ex As System.Exception
                Return BinaryResources.GetInt(1) <> 0
            End Try
        End Function
        ''' <summary>
        ''' Makes a velocity line with the same upper bound as A. Each X and Y component is
        ''' NextDouble minus a BinaryResources offset, times a BinaryResources scale, drawn
        ''' independently. A null surface gives a null velocity, as does any exception.
        ''' </summary>
        Private Function InitializeSurfaceVelocity(ByRef A As SurfaceLineModule.SurfaceLine, ByRef B As SlopeStability2.SlopeSearchSettings) As SurfaceLineModule.SurfaceLine
            Try
                If A Is Nothing Then Return Nothing
                Dim DD As New SurfaceLineModule.SurfaceLine
                Dim tbl0 As Integer = A.Points.GetUpperBound(BinaryResources.GetInt(1))
                DD.Points = New GraphDrawing2.DataPoint(tbl0) {}
                For i As Integer = BinaryResources.GetInt(1) To tbl0
                    DD.Points(i) = New GraphDrawing2.DataPoint()
                    DD.Points(i).X = (Me._random.NextDouble() - BinaryResources.GetDouble(17)) * BinaryResources.GetDouble(16)
                    DD.Points(i).Y = (Me._random.NextDouble() - BinaryResources.GetDouble(17)) * BinaryResources.GetDouble(16)
                Next
                Return DD
            Catch ex As System.Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Piecewise-linear ground elevation. ZTOP holds the X breakpoints and Q the elevations at
        ''' them. The first segment containing X is used. Left of the first breakpoint the first
        ''' elevation is returned; otherwise the last Q entry. Null or empty input and exceptions
        ''' return a BinaryResources default. The segment search assumes ZTOP increases.
        ''' </summary>
        Private Function InterpolateGroundElevation(ByRef XPosition As Double, ByRef ZTOP() As Double, ByRef Q() As Double) As Double
            Try
                If ZTOP Is Nothing OrElse Q Is Nothing OrElse ZTOP.Length = 0 Then Return BinaryResources.GetDouble(8)

                ' Find segment containing XPosition
                For i As Integer = BinaryResources.GetInt(1) To ZTOP.Length - BinaryResources.GetInt(3)
                    ' Both ends are inclusive, so an X exactly on a breakpoint matches the earlier
                    ' of the two segments sharing it.
                    If XPosition >= ZTOP(i) AndAlso XPosition <= ZTOP(i + BinaryResources.GetInt(0)) Then
                        ' Linear interpolation within segment
                        Dim t As Double = (XPosition - ZTOP(i)) / (ZTOP(i + BinaryResources.GetInt(0)) - ZTOP(i))
                        ' For breakpoints 0 and 10 with elevations 5 and 7, X = 4 gives t = 0.4
                        ' and 5 + 0.4·2 = 5.8.
                        Return Q(i) + t * (Q(i + BinaryResources.GetInt(0)) - Q(i))
                    End If
                Next

                ' Fallback: return boundary value
                If XPosition < ZTOP(BinaryResources.GetInt(1)) Then Return Q(BinaryResources.GetInt(1))
                ' Reached when X is to the right of the last breakpoint or not inside any segment.
                Return Q(Q.Length - BinaryResources.GetInt(0))
            Catch ex As System.Exception
                Return BinaryResources.GetDouble(8)
            End Try
        End Function
        ''' <summary>
        ''' Scales every point about the first-index point by ShiftStep, with no end pinning. That
        ''' point itself is unchanged, since its offset is zero.
        ''' </summary>
        Private Sub ApplyRandomScale(ByRef Input_surface As SurfaceLineModule.SurfaceLine, ByRef ShiftStep As Double)
            Try
                If Input_surface Is Nothing Then Exit Sub
                Dim NP As Integer = Input_surface.Points.GetUpperBound(BinaryResources.GetInt(1))
                If NP < BinaryResources.GetInt(0) Then Exit Sub
                Dim Xcenter As Double = Input_surface.Points(BinaryResources.GetInt(1)).X
                Dim Ycenter As Double = Input_surface.Points(BinaryResources.GetInt(1)).Y
                For i As Integer = BinaryResources.GetInt(1) To NP
                    Dim dx As Double = Input_surface.Points(i).X - Xcenter
                    Dim dy As Double = Input_surface.Points(i).Y - Ycenter
                    Input_surface.Points(i).X = Xcenter + dx * ShiftStep
                    Input_surface.Points(i).Y = Ycenter + dy * ShiftStep
                Next i
            Catch ex As System.Exception

            End Try
        End Sub
    End Class
End Module

Partial Module WallAnalysis2
    Partial Public Class ActiveSurfaceAnalyzer

        ' Trial surfaces of the wall's active/passive search. Each runs from the ground at xStart to
        ' the ground at xEnd in numPoints segments and lies below the chord by a share of the chord's
        ' length that its shape gives; with checkBelowGround the interior points must lie below the
        ' stage's ground and the surface must pass the ground crossing check.

        ' Curved surface, sagging 10 to 50 % of the chord at mid-span (as the slope search's older
        ' generator lays it).
        Public Function GenerateReasonableTrialCustomSurface(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByVal checkBelowGround As Boolean, ByRef project As CountryLookup.ProjectModel) As Boolean
            ' 4·sag·t·(1−t) is 0 at both ends and peaks at sag when t is 0.5. For example, sag 0.3
            ' on a 20 m chord drops the mid-point 6 m below the chord.
            Dim sag As Double = 0.1 + 0.4 * _random.NextDouble()
            Return LayTrialSurface(stage, section, project, xStart, xEnd, numPoints, surface, checkBelowGround, Function(t) 4 * sag * t * (1 - t))
        End Function

        ' Active wedge: two planes meeting at a random point of the span, 10 to 50 % of the chord deep.
        Public Function GenerateReasonableTrialSurfaceWedge(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByVal checkBelowGround As Boolean, ByRef project As CountryLookup.ProjectModel) As Boolean
            ' The kink lands between 20 and 80 % of the span.
            Return LayTrialSurface(stage, section, project, xStart, xEnd, numPoints, surface, checkBelowGround, WedgeDrop(0.2 + 0.6 * _random.NextDouble(), 0.1 + 0.4 * _random.NextDouble()))
        End Function

        ' Passive wedge: as the active one but flatter (passive planes lie closer to the horizontal),
        ' 5 to 30 % of the chord deep.
        Public Function GenerateReasonableTrialCustomSurfacePassiveWedge(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByVal checkBelowGround As Boolean, ByRef project As CountryLookup.ProjectModel) As Boolean
            ' The kink range is the same as the active wedge's; only the depth range is shallower.
            Return LayTrialSurface(stage, section, project, xStart, xEnd, numPoints, surface, checkBelowGround, WedgeDrop(0.2 + 0.6 * _random.NextDouble(), 0.05 + 0.25 * _random.NextDouble()))
        End Function

        ' Bilinear active surface with its kink at kinkShare of the span and kinkDepth (share of the
        ' chord) below it, in the search's AUTO_nP segments.
        Public Function GenerateReasonableTrialSurfaceActiveBilinear(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByVal kinkShare As Double, ByVal kinkDepth As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByVal checkBelowGround As Boolean, ByRef project As CountryLookup.ProjectModel) As Boolean
            ' The segment count is floored at 2 because LayTrialSurface rejects fewer.
            Return LayTrialSurface(stage, section, project, xStart, xEnd, Math.Max(2, settings.AUTO_nP), surface, checkBelowGround, WedgeDrop(kinkShare, kinkDepth))
        End Function

        ' Composite surface: the curved surface with its bottom cut flat at flatShare (0 to 1) of its sag.
        Public Function GenerateReasonableTrialCompositeSurface(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByVal checkBelowGround As Boolean, ByRef project As CountryLookup.ProjectModel, ByVal flatShare As Double) As Boolean
            Dim sag As Double = 0.1 + 0.4 * _random.NextDouble()
            ' flatShare is clamped to 0–1. A share of 0 cuts the whole sag away, leaving the
            ' straight chord.
            Dim flat As Double = sag * Math.Min(1, Math.Max(0, flatShare))
            ' The drop is the lower of the parabola and the cut. For example, sag 0.4 and
            ' flatShare 0.5 give a cut at 0.2. That cut takes over where 1.6·t·(1−t) exceeds 0.2,
            ' for t between about 0.146 and 0.854.
            Return LayTrialSurface(stage, section, project, xStart, xEnd, numPoints, surface, checkBelowGround, Function(t) Math.Min(4 * sag * t * (1 - t), flat))
        End Function

        ''' <summary>
        ''' Triangular drop: it rises linearly from 0 at t = 0 to depth at the kink, then falls back
        ''' to 0 at t = 1. For example, with kink 0.4 and depth 0.3, t = 0.2 gives 0.15 and t = 0.7
        ''' gives 0.3·0.3/0.6 = 0.15.
        ''' </summary>
        Private Shared Function WedgeDrop(ByVal kinkShare As Double, ByVal depth As Double) As Func(Of Double, Double)
            ' Clamping the kink to 0.05–0.95 keeps both t/k and (1−t)/(1−k) away from division by
            ' zero.
            Dim k As Double = Math.Min(0.95, Math.Max(0.05, kinkShare))
            Return Function(t) If(t <= k, depth * t / k, depth * (1 - t) / (1 - k))
        End Function

        ''' <summary>
        ''' Lays the points of a trial surface. Each point sits on the straight line between the
        ''' ground at both ends, lowered by chord·dropShare(t). For example, ground 10 at X 0 and 14
        ''' at X 30 gives a chord of √916 ≈ 30.27. A drop share of 0.25 at t = 0.5 then puts Y at 12
        ''' − 7.57 ≈ 4.43. Returns False without touching surface.Points when the span or segment
        ''' count is invalid, or when an interior point fails the ground test.
        ''' </summary>
        Private Function LayTrialSurface(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel, ByVal xStart As Double, ByVal xEnd As Double, ByVal numPoints As Integer, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal checkBelowGround As Boolean, ByVal dropShare As Func(Of Double, Double)) As Boolean
            If xEnd < xStart Then
                ' Reversed ends are swapped, so callers may pass them in either order.
                Dim tx As Double = xStart : xStart = xEnd : xEnd = tx
            End If
            If numPoints < 2 OrElse xEnd <= xStart Then Return False
            ' surface is ByRef, so a new object created here replaces the caller's Nothing.
            If surface Is Nothing Then surface = New SurfaceLineModule.SurfaceLine
            Dim y0 As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, xStart, section, project)
            Dim y1 As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, xEnd, section, project)
            ' Depths are scaled by the chord rather than the horizontal span, so a sloping ground
            ' line gives a proportionally deeper surface.
            Dim chord As Double = Math.Sqrt((xEnd - xStart) ^ 2 + (y1 - y0) ^ 2)
            Dim pts(numPoints) As GraphDrawing2.DataPoint
            For i As Integer = 0 To numPoints
                Dim t As Double = i / numPoints
                pts(i).X = xStart + (xEnd - xStart) * t
                pts(i).Y = y0 + (y1 - y0) * t - chord * dropShare(t)
                ' End points are skipped because every drop shape here is zero at t = 0 and t = 1,
                ' so the ends lie on the ground. The >= test rejects an interior point that merely
                ' touches the ground.
                If checkBelowGround AndAlso i > 0 AndAlso i < numPoints Then
                    If pts(i).Y >= SurfaceCalculations.Y_SurfaceGeneral(stage, pts(i).X, section, project) Then Return False
                End If
            Next
            ' Points are assigned only after every interior point has passed, so a rejected trial
            ' leaves the caller's surface unchanged.
            surface.Points = pts
            If Not checkBelowGround Then Return True
            Dim groundX() As Double = Nothing
            Dim groundY() As Double = Nothing
            ' The stage's ground polyline is fetched into the two ByRef arrays for the final
            ' crossing check.
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(stage, section, groundX, groundY, True)
            Return CheckSurfaceIsReasonable(surface, groundX, groundY)
        End Function

        ' Final step of the active swarm search: each interior point of the best surface is moved up
        ' and down by a step (the search's AUTO_DYi, else 1 % of the span), keeping a move that raises
        ' the active force; the step is halved after a pass without gain, down to 1/64 of its start.
        Private Sub LocalActiveForceRefinementSearch(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef firstIndex As Integer, ByRef secondIndex As Integer, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef firstFlag As Boolean, ByRef firstValue As Double, ByRef secondValue As Double, ByRef secondFlag As Boolean, ByRef logFile As FileUtilities.LogFile, ByRef thirdFlag As Boolean, ByRef project As CountryLookup.ProjectModel)
            ' VB lambdas cannot capture ByRef parameters, so every value the evaluator needs is
            ' first copied into a local.
            Dim st As Integer = stage, sec As SummaryTableBuilder.DesignSection = section, cs As SoilCodeDefaults.SoilCodeSet = codeSet, bo As BoringHelpers.Boring = boring, sl As List(Of EarthPressure.SoilLayer2) = soilLayers, se As SlopeStability2.SlopeSearchSettings = settings
            Dim i1 As Integer = firstIndex, i2 As Integer = secondIndex, lo() As Double = lowerLimits, hi() As Double = upperLimits, f1 As Boolean = firstFlag, v1 As Double = firstValue, v2 As Double = secondValue, f2 As Boolean = secondFlag, pr As CountryLookup.ProjectModel = project
            ' The direction flag is the negation of DR_Side > 0, while the passive evaluator uses
            ' SideIndex > 0 directly.
            Dim eval As Func(Of SurfaceLineModule.SurfaceLine, Double) =
                Function(s) EvaluateActiveForce(st, sec, cs, bo, sl, se, s, i1, i2, lo, hi, f1, v1, v2, f2, Not (DR_Side > 0), BinaryResources.GetDouble(8), True, BinaryResources.GetDouble(9) - RC_Side, pr)
            ' Passing True makes RefineBestSurface keep moves that raise BestActiveForce.
            RefineBestSurface(eval, True, lowerLimits, upperLimits, settings)
        End Sub

        ' The passive counterpart: a move is kept where it lowers the passive force.
        Private Sub LocalPassiveForceRefinementSearch(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef firstIndex As Integer, ByRef secondIndex As Integer, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef firstFlag As Boolean, ByRef firstValue As Double, ByRef secondValue As Double, ByRef secondFlag As Boolean, ByRef logFile As FileUtilities.LogFile, ByRef thirdFlag As Boolean, ByRef project As CountryLookup.ProjectModel)
            ' The passive direction flag comes from SideIndex, not DR_Side.
            Dim reverseDirection As Boolean = SideIndex > 0
            Dim st As Integer = stage, sec As SummaryTableBuilder.DesignSection = section, cs As SoilCodeDefaults.SoilCodeSet = codeSet, bo As BoringHelpers.Boring = boring, sl As List(Of EarthPressure.SoilLayer2) = soilLayers, se As SlopeStability2.SlopeSearchSettings = settings
            Dim i1 As Integer = firstIndex, i2 As Integer = secondIndex, lo() As Double = lowerLimits, hi() As Double = upperLimits, f1 As Boolean = firstFlag, v1 As Double = firstValue, v2 As Double = secondValue, f2 As Boolean = secondFlag, pr As CountryLookup.ProjectModel = project
            Dim eval As Func(Of SurfaceLineModule.SurfaceLine, Double) =
                Function(s) EvaluatePassiveForce(st, sec, cs, bo, sl, se, s, i1, i2, lo, hi, f1, v1, v2, f2, reverseDirection, BinaryResources.GetDouble(8), True, BinaryResources.GetDouble(9) - RC_Side, pr)
            ' Passing False makes RefineBestSurface keep moves that lower BestActiveForce.
            RefineBestSurface(eval, False, lowerLimits, upperLimits, settings)
        End Sub

        ''' <summary>
        ''' Coordinate-wise pattern search on BestSurface. Each interior point is nudged up, then
        ''' down. The first move that passes the angle check and improves the force replaces
        ''' BestSurface and BestActiveForce, and the scan goes on to the next point. End points are
        ''' never moved. There is no pass limit, so the loop ends only when repeated halving takes
        ''' the step below minStep.
        ''' </summary>
        Private Sub RefineBestSurface(ByVal eval As Func(Of SurfaceLineModule.SurfaceLine, Double), ByVal maximize As Boolean, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef settings As SlopeStability2.SlopeSearchSettings)
            If BestSurface Is Nothing OrElse BestSurface.Points Is Nothing Then Exit Sub
            Dim np As Integer = BestSurface.Points.GetUpperBound(0)
            ' Fewer than three points leaves no interior point to move.
            If np < 2 Then Exit Sub
            Dim stepY As Double = settings.AUTO_DYi
            ' For a span from X 0 to X 50 with AUTO_DYi 0, the step is 0.5 and minStep is about
            ' 0.0078.
            If stepY <= 0 Then stepY = 0.01 * Math.Abs(BestSurface.Points(np).X - BestSurface.Points(0).X)
            ' A zero step would make minStep zero, and halving zero would never drop below it, so
            ' the loop would not end.
            If stepY <= 0 Then Exit Sub
            Dim minStep As Double = stepY / 64
            ' One trial object is reused; Copy restores it from BestSurface before each move.
            Dim trial As New SurfaceLineModule.SurfaceLine
            Do While stepY >= minStep
                Dim improved As Boolean = False
                For i As Integer = 1 To np - 1
                    For Each dirY As Integer In {1, -1}
                        BestSurface.Copy(BestSurface, trial)
                        trial.Points(i).Y += dirY * stepY
                        If Not SlopeStability2.SlopeAnalysis.SlopeSurfaceMeetsAngleLimitCriteria(trial, lowerLimits, upperLimits, settings) Then Continue For
                        Dim f As Double
                        Try
                            ' An evaluator failure counts as a rejected move rather than ending
                            ' the search.
                            f = eval(trial)
                        Catch ex As Exception
                            Continue For
                        End Try
                        ' A NaN force is rejected, leaving BestSurface unchanged.
                        If Double.IsNaN(f) Then Continue For
                        ' BestActiveForce holds the best value for either search direction: the
                        ' largest active force or the smallest passive force.
                        If (maximize AndAlso f > BestActiveForce) OrElse (Not maximize AndAlso f < BestActiveForce) Then
                            BestActiveForce = f
                            trial.Copy(trial, BestSurface)
                            improved = True
                            ' This leaves only the direction loop. After an upward gain the
                            ' downward move is not tried, and the scan continues with the next
                            ' point.
                            Exit For
                        End If
                    Next
                Next
                ' The step is halved only after a full pass with no gain. A pass with any gain
                ' repeats at the same step.
                If Not improved Then stepY /= 2
            Loop
        End Sub
    End Class
End Module
