''' <summary>
''' Searches for one value per block of a block gravity wall that minimises a weighted cost while
''' keeping stage safety factors at or above set thresholds. CalculateWall evaluates a candidate
''' list: it writes the values into a cloned design section and into the project's wall entry, runs
''' the full calculation, compares the stage minima with the thresholds in WallBounds, and then
''' restores the wall entry. OptimizeWall runs a genetic search (SelectParent, Crossover, Mutate,
''' EnforceMonotonicConstraint), and OptimizeWallDK runs a stepwise grid search (OptimizeBlockWidth,
''' OptimizeBaseBlockWidth); both rely on CalculateWall. GravityWallOptimizer picks the critical
''' design section, builds bounds from block heights, copes and offsets, and runs OptimizeWallDK. It
''' shows the outcome in a message box and writes the values back into the project only when the
''' user answers Yes.
''' </summary>
Module WallOptimizers
    Public Class WallSearch
        ''' <summary>
        ''' Search space and acceptance thresholds. Weights, LowerBounds and UpperBounds are read by
        ''' block index without any length check, so each must hold one entry per block. The Min*
        ''' thresholds are compared with stages that have EQ_Use off, and the Cope* thresholds with
        ''' stages that have EQ_Use on.
        ''' </summary>
        Public Class WallBounds
            Public RT As New WallStressCalculator.WallData()
            ''' <summary>
            ''' A candidate's cost is the sum of Weights(i) times value(i). Weights.Count also sets
            ''' how many blocks OptimizeWall generates and CalculateWall prices.
            ''' BlockWallOptimizerRoutine fills this with block heights.
            ''' </summary>
            Public Property Weights As List(Of Double)
            Public Property LowerBounds As List(Of Double)      'blocks lower bounds
            Public Property UpperBounds As List(Of Double)      'blocks upper bound
            ''' <summary>
            ''' Each threshold passes when the matching minimum found by CalculateWall is greater
            ''' than or equal to it.
            ''' </summary>
            Public Property MinRotation As Double
            Public Property MinSlide As Double
            Public Property MinBearing As Double
            Public Property CopeRotation As Double
            Public Property CopeSlide As Double
            Public Property CopeBearing As Double
            ''' <summary>
            ''' Defaults only. BlockWallOptimizerRoutine overwrites all six thresholds before
            ''' searching.
            ''' </summary>
            Public Sub New()
                MinRotation = BinaryResources.GetDouble(83)
                MinSlide = BinaryResources.GetDouble(83)
                MinBearing = BinaryResources.GetDouble(43)
                CopeRotation = BinaryResources.GetDouble(9)
                CopeSlide = BinaryResources.GetDouble(9)
                CopeBearing = BinaryResources.GetDouble(9)
                Me.Weights = New List(Of Double)
                Me.LowerBounds = New List(Of Double)
                Me.UpperBounds = New List(Of Double)
            End Sub
        End Class
        ''' <summary>
        ''' Outcome of one CalculateWall evaluation. It holds the candidate values, their cost, the
        ''' stage minima, the per-anchor factors and the pass/fail flag.
        ''' </summary>
        Public Class WallResult
            Public RT As WallStressCalculator.WallData
            Public Property Elevations As New List(Of Double)
            ''' <summary>
            ''' Set only when at least one active stage with EQ_Use off was seen. When it is False,
            ''' RotationMin, SlideMin and FSbear keep their start value.
            ''' </summary>
            Public Property HasRotationLimits As Boolean
            Public Property RotationMin As Double
            Public Property SlideMin As Double
            Public Property FSbear As Double
            Public Property TotalCost As Double
            Public Property IsValid As Boolean
            ''' <summary>
            ''' Counterpart of HasRotationLimits for active stages with EQ_Use on; it governs the
            ''' three Cope*Min values.
            ''' </summary>
            Public Property HasCopeLimits As Boolean
            Public Property CopeRotationMin As Double
            Public Property CopeSlideMin As Double
            Public Property CopeBearingMin As Double
            ''' <summary>
            ''' One entry per anchor of the wall. CalculateWall indexes this list with a block index
            ''' when counter is above zero, so the wall must have at least that many anchors.
            ''' </summary>
            Public Property RotationFactors As List(Of SegmentGeometry.StageResult)
            Public Property CopeFactors As List(Of SegmentGeometry.StageResult)
            ''' <summary>
            ''' Rebuilds both lists from scratch. For each anchor, it stores the anchor's minimum
            ''' rotation and sliding factors over the wall's stages: results for the False flag go
            ''' to RotationFactors, and results for the True flag go to CopeFactors.
            ''' </summary>
            Public Sub PassBlockResultsFromDS(ByRef cs As SummaryTableBuilder.DesignSection, ByRef nux As Integer)
                RotationFactors = New List(Of SegmentGeometry.StageResult)
                CopeFactors = New List(Of SegmentGeometry.StageResult)
                Dim nst As Integer = cs.GetNumberOfStages
                For ib = 0 To cs.Walls(nux).TieRods.Anchors.GetUpperBound(0)
                    Dim d1l As SegmentGeometry.StageResult
                    d1l = New SegmentGeometry.StageResult()
                    d1l.SlopeA = cs.Walls(nux).TieRods.Anchors(ib).ReturnMinFSrot(cs.Walls(nux).Stages, False)
                    d1l.FsSlide = cs.Walls(nux).TieRods.Anchors(ib).ReturnMinFSslide(cs.Walls(nux).Stages, False)
                    RotationFactors.Add(d1l)
                    Dim d1u As SegmentGeometry.StageResult
                    d1u = New SegmentGeometry.StageResult()
                    d1u.SlopeA = cs.Walls(nux).TieRods.Anchors(ib).ReturnMinFSrot(cs.Walls(nux).Stages, True)
                    d1u.FsSlide = cs.Walls(nux).TieRods.Anchors(ib).ReturnMinFSslide(cs.Walls(nux).Stages, True)
                    CopeFactors.Add(d1u)
                Next
            End Sub
        End Class
        ''' <summary>
        ''' Cheap checks come first, and the full calculation runs only when they pass. A list such
        ''' as {1.5, 1.0} fails the non-decreasing test at index 1, and a value outside its bounds
        ''' fails the second loop. Both bounds lists must be at least as long as bt.
        ''' </summary>
        Public Function IsConfigurationValid(ByVal rd3 As WallBounds, ByVal bt As List(Of Double), ByRef rts As CountryLookup.ProjectModel, ByRef cs As SummaryTableBuilder.DesignSection, ByRef nux As Integer, ByRef l As Integer) As Boolean
            'Check monotonic constraint.
            For i1 As Integer = 1 To bt.Count - 1
                If bt(i1) < bt(i1 - 1) Then Return False
            Next
            'Check bounds constraints
            For i1 As Integer = 0 To bt.Count - 1
                If bt(i1) < rd3.LowerBounds(i1) OrElse bt(i1) > rd3.UpperBounds(i1) Then Return False
            Next
            Return CalculateWall(rd3, bt, cs, rts, nux, l, -1).IsValid
        End Function
        ''' <summary>
        ''' Prices the candidate, applies it to a clone of cs, runs the whole calculation, gathers
        ''' stage minima and decides IsValid. A counter of -1 or 0 judges the whole wall; a positive
        ''' counter judges only that anchor's factors.
        ''' </summary>
        Private Function CalculateWall(ByVal rd3 As WallBounds, ByVal bt As List(Of Double), ByVal cs As SummaryTableBuilder.DesignSection, ByVal rts As CountryLookup.ProjectModel, ByVal nux As Integer, ByRef l As Integer, Optional ByVal counter As Integer = -1) As WallResult
            Dim rod3 As New WallResult()
            ' A copy is taken, so later edits the searches make to bt do not change the stored
            ' result.
            rod3.Elevations = New List(Of Double)(bt)
            rod3.TotalCost = 0
            ' Example: Weights {0.6, 0.6} with bt {1.0, 1.5} gives 0.6 + 0.9 = 1.5. bt must have
            ' at least Weights.Count entries.
            For ia As Integer = 0 To rd3.Weights.Count - 1
                rod3.TotalCost += rd3.Weights(ia) * bt(ia)
            Next
            Dim rRTu = rd3.RT
            ' Trial values go into a clone, so cs itself is left unchanged by the evaluation.
            Dim cc1 As SummaryTableBuilder.DesignSection = cs.Clone(rts)
            Dim rRT As New WallStressCalculator.WallData
            Dim dRTw As WallStressCalculator.WallData = rts.WallDataItems(cc1.Walls(nux).MyWall.MyRT_WallIndex)
            ' rRT is a snapshot of the project's wall entry. It supplies the original
            ' Btop-minus-Width offset below and is copied back into dRTw before returning.
            WallStressCalculator.Copy_RT_Wall(rts.WallDataItems(cc1.Walls(nux).MyWall.MyRT_WallIndex), rRT)
            For i = 0 To rod3.Elevations.Count - 1
                cc1.Walls(nux).TieRods.Blocks(i).Width = rod3.Elevations(i)
                ' Btop keeps its original distance from Width. Example: an original Width of 1.2
                ' with Btop 1.5, and a new value of 1.8, gives Btop 1.8 + 1.5 - 1.2 = 2.1.
                cc1.Walls(nux).TieRods.Blocks(i).Btop = rod3.Elevations(i) + rRT.Blocks(i).Btop - rRT.Blocks(i).Width
                ' The same values are written into the project's wall entry dRTw, which the copy
                ' from rRT at the end resets.
                dRTw.Blocks(i).Width = cc1.Walls(nux).TieRods.Blocks(i).Width
                dRTw.Blocks(i).Btop = cc1.Walls(nux).TieRods.Blocks(i).Btop
            Next
            ' The clone's wall path and stages are refreshed from the new block values before the
            ' full calculation runs on the clone. l is passed through unchanged.
            WallStressCalculator.Set_RT_WallPath(cc1.Walls(nux).TieRods, cc1.Walls(nux).MyWall, cc1.ProjectInfo, rts)
            StageArrayUtils.Recheck_Stages(cc1.ProjectInfo, cc1, rts)
            Dim ncm As Integer = 0
            SoilSpringSetup.MseCalculator.CalculateALLnew(rts, Nothing, cc1, Nothing, Nothing, l, Nothing, ncm, Nothing, False, False, False)

            ' Each minimum starts at one shared start value and is only lowered by Math.Min. If no
            ' stage of a kind is active, the minimum stays at that value and its Has flag stays
            ' False.
            rod3.HasRotationLimits = False
            rod3.RotationMin = BinaryResources.GetDouble(88)
            rod3.SlideMin = BinaryResources.GetDouble(88)
            rod3.FSbear = BinaryResources.GetDouble(88)
            rod3.HasCopeLimits = False
            rod3.CopeRotationMin = BinaryResources.GetDouble(88)
            rod3.CopeSlideMin = BinaryResources.GetDouble(88)
            rod3.CopeBearingMin = BinaryResources.GetDouble(88)
            rod3.PassBlockResultsFromDS(cc1, nux)
            Dim nst As Integer = cc1.Walls(nux).Settings.StageCount
            ' Only stages with fa set contribute. EQ_Use decides whether a stage feeds the plain
            ' minima or the cope minima.
            For j As Integer = 0 To cc1.GetNumberOfStages
                If cc1.Walls(nux).Stages(j).fa Then
                    If Not cc1.Walls(nux).Stages(j).EQ_Use Then
                        rod3.HasRotationLimits = True
                        rod3.RotationMin = Math.Min(rod3.RotationMin, cc1.Walls(nux).Stages(j).bn)
                        rod3.SlideMin = Math.Min(rod3.SlideMin, cc1.Walls(nux).Stages(j).bq)
                        rod3.FSbear = Math.Min(rod3.FSbear, cc1.Walls(nux).Stages(j).dd)
                    Else
                        rod3.HasCopeLimits = True
                        rod3.CopeRotationMin = Math.Min(rod3.CopeRotationMin, cc1.Walls(nux).Stages(j).bn)
                        rod3.CopeSlideMin = Math.Min(rod3.CopeSlideMin, cc1.Walls(nux).Stages(j).bq)
                        rod3.CopeBearingMin = Math.Min(rod3.CopeBearingMin, cc1.Walls(nux).Stages(j).dd)
                    End If
                End If
            Next
            ' Counter 0 also takes this whole-wall path, so block 0 is always judged on all
            ' stages, including bearing. With no plain stage, the result is invalid whatever the
            ' cope stages show.
            If counter <= 0 Then
                'calculate the set of Valid
                If rod3.HasRotationLimits Then
                    rod3.IsValid = If(rod3.RotationMin >= rd3.MinRotation AndAlso rod3.SlideMin >= rd3.MinSlide AndAlso rod3.FSbear >= rd3.MinBearing, True, False)
                Else
                    rod3.IsValid = False
                End If
                ' The cope check can only turn IsValid off; it never turns it on.
                If rod3.HasCopeLimits Then
                    If Not (rod3.CopeRotationMin >= rd3.CopeRotation AndAlso rod3.CopeSlideMin >= rd3.CopeSlide AndAlso rod3.CopeBearingMin >= rd3.CopeBearing) Then
                        rod3.IsValid = False
                    End If
                End If
            Else
                ' For a positive counter, only anchor counter's rotation and sliding factors are
                ' compared. Bearing is not checked here.
                If rod3.HasRotationLimits Then
                    rod3.IsValid = If(rod3.RotationFactors(counter).SlopeA >= rd3.MinRotation AndAlso rod3.RotationFactors(counter).FsSlide >= rd3.MinSlide, True, False)
                Else
                    rod3.IsValid = False
                End If
                If rod3.HasCopeLimits Then
                    If Not (rod3.IsValid = (rod3.CopeFactors(counter).SlopeA >= rd3.MinRotation) AndAlso rod3.CopeFactors(counter).FsSlide >= rd3.MinSlide) Then
                        rod3.IsValid = False
                    End If
                End If
            End If
            'restore original RT wall
            WallStressCalculator.Copy_RT_Wall(rRT, dRTw)
            ' The project's wall entry has just been reset from rRT, so repeated evaluations start
            ' from the same wall data.
            Return rod3
        End Function
        ''' <summary>
        ''' Genetic search. It builds a random population, keeps the cheapest valid result as an
        ''' elite, and breeds children by tournament selection, single-point crossover and mutation.
        ''' It stops after ngen generations, or earlier once gnl generations in a row leave the best
        ''' cost nearly unchanged.
        ''' </summary>
        Public Function OptimizeWall(ByVal rd3 As WallBounds, ByVal npop As Integer, ByVal ngen As Integer, ByVal pmutation As Double, ByRef rts As CountryLookup.ProjectModel, ByRef cs As SummaryTableBuilder.DesignSection, ByRef nux As Integer, ByRef l As Integer,
                Optional ByVal gnl As Integer = 5) As WallResult
            Dim rnd As New Random()
            Dim pop As New List(Of List(Of Double))
            Dim bst As WallResult = Nothing
            ' bc holds the best valid cost so far, and only a valid result with a lower cost
            ' replaces it. lw is the grid step that every generated and mutated value snaps to.
            Dim bc As Double = BinaryResources.GetDouble(202)
            Dim lw As Double = BinaryResources.GetDouble(17)
            Dim gs As Integer = 0
            Dim pc As Double = BinaryResources.GetDouble(202)
            For i = 0 To npop - 1
                Dim nh As New List(Of Double)
                ' Builds a non-decreasing list on the lw grid. Each value is drawn between max(its
                ' lower bound, previous value) and its upper bound. If some block has no grid
                ' point left, the list is discarded and drawn again. Example with lw = 0.5, lb =
                ' 1.1, ub = 2.0: ml = 3, mu = 4 - 3 + 1 = 2, giving 1.5 or 2.0.
                Do
                    nh.Clear()
                    Dim ly = rd3.LowerBounds(0)
                    For j = 0 To rd3.Weights.Count - 1
                        Dim lb = Math.Max(rd3.LowerBounds(j), ly)
                        Dim ub = rd3.UpperBounds(j)
                        If lb > ub Then Exit For
                        Dim ml = CInt(Math.Ceiling(lb / lw))
                        Dim mu = CInt(Math.Floor(ub / lw)) - ml + 1
                        If mu <= 0 Then Exit For
                        Dim mo = rnd.Next(mu)
                        ly = (ml + mo) * lw
                        nh.Add(ly)
                    Next
                Loop While nh.Count <> rd3.Weights.Count
                pop.Add(nh)
            Next
            Dim der As New List(Of WallResult)
            For Each ib In pop
                der.Add(CalculateWall(rd3, ib, cs, rts, nux, l, -1))
            Next
            For i1 As Integer = 0 To der.Count - 1
                Dim ee1 = der(i1)
                If ee1.IsValid AndAlso ee1.TotalCost < bc Then bst = ee1 : bc = ee1.TotalCost
            Next
            For k = 0 To ngen - 1
                ' gs counts consecutive generations whose best cost moved less than a tolerance.
                ' Reaching gnl ends the search.
                If gs >= gnl Then Exit For
                Dim nn As New List(Of List(Of Double))
                Dim newr As New List(Of WallResult)
                ' Elitism: the best list so far is carried over unchanged as the first member of
                ' the next generation.
                If bst IsNot Nothing Then nn.Add(New List(Of Double)(bst.Elevations))
                ' The mutation rate falls by pmutation / ngen with each generation, so later
                ' generations change fewer genes.
                Dim mr As Double = pmutation * (BinaryResources.GetDouble(9) - (k / ngen))
                While nn.Count < npop
                    ' Each SelectParent call runs CalculateWall for every contestant, so breeding
                    ' costs several full calculations per child.
                    Dim p1 As List(Of Double) = SelectParent(pop, rd3, rnd, cs, rts, nux, l)
                    Dim p2 As List(Of Double) = SelectParent(pop, rd3, rnd, cs, rts, nux, l)
                    Dim ch As List(Of Double) = Crossover(p1, p2, rnd)
                    Mutate(ch, rd3, mr, rnd, lw)
                    ' Crossover and mutation can break the ordering between neighbours, so every
                    ' child is passed through EnforceMonotonicConstraint before evaluation.
                    EnforceMonotonicConstraint(ch)
                    nn.Add(ch)
                End While
                For Each lt In nn
                    newr.Add(CalculateWall(rd3, lt, cs, rts, nux, l, -1))
                Next
                ' pc keeps the best cost from before this generation, so the tolerance test below
                ' measures only this generation's gain.
                pc = bc
                For i1 As Integer = 0 To newr.Count - 1
                    Dim ee1 = newr(i1)
                    If ee1.IsValid AndAlso ee1.TotalCost < bc Then bst = ee1 : bc = ee1.TotalCost
                Next
                If Math.Abs(pc - bc) < BinaryResources.GetDouble(426) Then gs += 1 Else gs = 0
                pop = nn
            Next
            If bst Is Nothing Then
                Dim bnd = rd3
                Dim sec = cs
                Dim prj = rts
                Dim idx = nux
                Dim refIdx = l
                ' Fallback when no valid result was ever found: the final population member with
                ' the lowest cost is recomputed and returned with IsValid False. Locals are copied
                ' because ByRef parameters cannot be used inside a lambda.
                Dim bp As List(Of Double) = pop.OrderBy(Function(sd) CalculateWall(bnd, sd, sec, prj, idx, refIdx, -1).TotalCost).First
                bst = CalculateWall(rd3, bp, cs, rts, nux, l, -1)
            End If
            Return bst
        End Function
        ''' <summary>
        ''' Tournament selection. It draws max(2, a fraction of the population) members with
        ''' replacement and returns the one with the lowest TotalCost, ignoring validity. TotalCost
        ''' depends only on Weights and the list, yet each contestant still goes through the full
        ''' CalculateWall.
        ''' </summary>
        Private Function SelectParent(ByVal st As List(Of List(Of Double)), ByVal rd3 As WallBounds, ByVal rn As Random, ByRef cs As SummaryTableBuilder.DesignSection, ByRef rts As CountryLookup.ProjectModel, ByRef nux As Integer, ByRef l As Integer) As List(Of Double)
            Dim [is] = Math.Max(2, CInt(st.Count * BinaryResources.GetDouble(16)))
            Dim cb As New List(Of List(Of Double))
            For i = 0 To [is] - 1
                Dim j = rn.Next(st.Count)
                cb.Add(st(j))
            Next
            Dim bnd = rd3
            Dim sec = cs
            Dim prj = rts
            Dim idx = nux
            Dim refIdx = l
            Return cb.OrderBy(Function(it) CalculateWall(bnd, it, sec, prj, idx, refIdx, -1).TotalCost).First
        End Function
        ''' <summary>
        ''' Single-point crossover. Entries before cp come from p1 and the rest come from p2.
        ''' Example: p1 {1,2,3}, p2 {4,5,6}, cp = 2 gives {1,2,6}. When cp is 0, the child is a copy
        ''' of p2. Both parents must be the same length.
        ''' </summary>
        Private Function Crossover(ByVal p1 As List(Of Double), ByVal p2 As List(Of Double), ByVal rn As Random) As List(Of Double)
            Dim ch As New List(Of Double)
            Dim cp = rn.Next(p1.Count)
            For i = 0 To p1.Count - 1
                If i < cp Then ch.Add(p1(i)) Else ch.Add(p2(i))
            Next
            Return ch
        End Function
        ''' <summary>
        ''' Each entry mutates with probability mr to a grid point of step sw. The point lies within
        ''' the entry's own bounds and between its current neighbours. OptimizeWall passes lw as sw.
        ''' </summary>
        Private Sub Mutate(ByVal ch As List(Of Double), ByVal rd3 As WallBounds, ByVal mr As Double, ByVal rn As Random, Optional ByVal sw As Double = 0.5)
            For i As Integer = 0 To ch.Count - 1
                If rn.NextDouble() < mr Then
                    Dim bl = rd3.LowerBounds(i)
                    Dim bu = rd3.UpperBounds(i)
                    ' The left neighbour may already have mutated in this pass, so its new value
                    ' bounds this entry.
                    If i > 0 Then bl = Math.Max(bl, ch(i - 1))
                    If i < ch.Count - 1 Then bu = Math.Min(bu, ch(i + 1))
                    If bl <= bu Then
                        Dim rw As Double = Math.Round(ch(i) / sw) * sw
                        Dim ml = CInt(Math.Ceiling(bl / sw))
                        Dim mu = CInt(Math.Floor(bu / sw)) - ml + 1
                        If mu > 0 Then
                            Dim off = rn.Next(mu)
                            Dim nw = (ml + off) * sw
                            ' The new point is moved one step, wrapping around, when it lands on
                            ' the rounded current value and another choice exists. Example: ml =
                            ' 4, mu = 3, off = 2 matching the current value gives off = 0.
                            If Math.Abs(nw - rw) < BinaryResources.GetDouble(240) AndAlso mu > 1 Then off = (off + 1) Mod mu : nw = (ml + off) * sw
                            ch(i) = nw
                        End If
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Walks from the second-to-last entry down to index 0 and raises each entry to at least
        ''' the entry after it. Example: {1.0, 2.0, 1.5} becomes {2.0, 2.0, 1.5}. An empty or
        ''' one-entry list is left unchanged.
        ''' </summary>
        Private Sub EnforceMonotonicConstraint(ByVal ch As List(Of Double))
            For i = ch.Count - 2 To 0 Step -1
                ch(i) = Math.Max(ch(i), ch(i + 1))
            Next
        End Sub
        ''' <summary>
        ''' Stepwise search. If the wall has no offsets or copes, it starts at the lower bounds,
        ''' then raises blocks from the top one down until a check passes, then refines each block
        ''' and finally the base block. With offsets or copes, it starts from the current Btop
        ''' values and steps the whole list with ListAddVal.
        ''' </summary>
        Public Function OptimizeWallDK(ByVal rd3 As WallBounds, ByRef rts As CountryLookup.ProjectModel, ByRef cs As SummaryTableBuilder.DesignSection, ByRef nux As Integer, ByRef l As Integer, Optional ByVal gnl As Integer = 5) As WallResult
            Dim nu As Integer = rd3.Weights.Count - 1
            Dim lw As Double = BinaryResources.GetDouble(17)
            ' The grid step depends on the project's unit system.
            If cs.ProjectInfo.UnitSystem > 1 Then lw = BinaryResources.GetDouble(1)
            Dim ocs As WallStressCalculator.WallData = rts.WallDataItems(cs.Walls(nux).MyWall.MyRT_WallIndex)
            Dim fco As Boolean = ocs.HasOffsetsOrCopes()
            Dim bts As WallResult
            Dim ia As New List(Of Double)
            For i = 0 To nu
                ia.Add(rd3.LowerBounds(i))
            Next
            If Not fco Then
                EnforceMonotonicConstraint(ia)
                bts = CalculateWall(rd3, ia, cs, rts, nux, l)
                If Not bts.IsValid Then
                    For i = nu To 0 Step -1
                        Dim ib As New List(Of Double)(ia)
                        ' The number of steps comes from Convert.ToInt32, which rounds half to
                        ' even. Example: lower 1.0, upper 2.0, lw 0.5 tries 1.0, 1.5 and 2.0.
                        For j = 0 To Convert.ToInt32((rd3.UpperBounds(i) - rd3.LowerBounds(i)) / lw) + 1 - 1
                            ib(i) = rd3.LowerBounds(i) + j * lw
                            EnforceMonotonicConstraint(ib)
                            ' After ordering is enforced, a value below the current start list is
                            ' skipped, so a block only moves upward.
                            If ib(i) < ia(i) Then Continue For
                            ' Passing i as counter judges block i by its own anchor's factors
                            ' only; block 0 is judged on the whole wall.
                            Dim rr1 = CalculateWall(rd3, ib, cs, rts, nux, l, i)
                            If rr1.IsValid Then
                                bts = rr1 : ia = New List(Of Double)(ib) : Exit For
                            End If
                        Next
                    Next
                End If
            Else
                ia.Clear()
                For i = 0 To ocs.Blocks.Count - 1
                    ' This overwrites the caller's LowerBounds with the current Btop values, and
                    ' the change stays in rd3 after return.
                    rd3.LowerBounds(i) = ocs.Blocks(i).Btop
                    ia.Add(ocs.Blocks(i).Btop)
                Next
                ' ndo sets the step limit; the loop runs at most ndo + 1 times and stops at the
                ' first valid result.
                Dim ndo As Integer = BinaryResources.GetInt(71)
                Dim bd As New List(Of Double)(ia)
                bts = CalculateWall(rd3, ia, cs, rts, nux, l)
                If Not bts.IsValid Then
                    For n = 0 To ndo
                        GeometryHelpers.ListAddVal(bd, lw)
                        Dim tst As WallResult = CalculateWall(rd3, bd, cs, rts, nux, l)
                        If tst.IsValid Then bts = tst : ia = New List(Of Double)(bd) : Exit For
                    Next
                Else
                    For n = 0 To ndo
                        Dim tst As WallResult = CalculateWall(rd3, bd, cs, rts, nux, l)
                        If tst.IsValid Then bts = tst : ia = New List(Of Double)(bd) : Exit For
                        GeometryHelpers.ListAddVal(bd, -lw)
                    Next
                End If
            End If
            ' With no valid start, the failed result is returned as is, and no refinement runs.
            If Not bts.IsValid Then Return bts
            If Not fco Then
                For i = nu To 0 Step -1
                    Dim mx As Integer
                    mx = 0
                    ' Each block is refined from the top down while the others are held fixed. The
                    ' list is re-ordered and re-checked with that block's counter after each
                    ' change.
                    Dim obw As Double = OptimizeBlockWidth(i, ia, rd3, cs, rts, nux, l, lw)
                    ia(i) = obw
                    EnforceMonotonicConstraint(ia)
                    bts = CalculateWall(rd3, ia, cs, rts, nux, l, i)
                    If Not bts.IsValid Then mx = mx + 1
                Next
                ' The base block is handled last, by a routine that also checks bearing.
                If bts.IsValid Then
                    Dim ow As Double = OptimizeBaseBlockWidth(ia, rd3, cs, rts, nux, l, lw)
                    ia(0) = ow
                    bts = CalculateWall(rd3, ia, cs, rts, nux, l)
                End If
            End If
            Return bts
        End Function
        ''' <summary>
        ''' Coordinate search for block i. The current list sets the baseline cost, or the start
        ''' value when the list is invalid. Every grid point between the neighbour-limited bounds is
        ''' then tried, and the cheapest valid one is kept. Example: lw 0.5, ly 1.2, uy 2.6 tries
        ''' 1.5, 2.0 and 2.5. The original value is returned when nothing is cheaper.
        ''' </summary>
        Private Function OptimizeBlockWidth(ByVal i As Integer, ByVal ia As List(Of Double), ByVal rd3 As WallBounds, ByVal cs As SummaryTableBuilder.DesignSection, ByVal rts As CountryLookup.ProjectModel, ByVal nux As Integer, ByVal l As Integer, ByVal lw As Double) As Double
            Dim bw As Double = ia(i)
            Dim bc As Double = BinaryResources.GetDouble(202)
            Dim nf As WallResult = CalculateWall(rd3, ia, cs, rts, nux, l)
            If nf.IsValid Then bc = nf.TotalCost
            Dim ly = rd3.LowerBounds(i)
            Dim uy = rd3.UpperBounds(i)
            If i > 0 Then ly = Math.Max(ly, ia(i - 1))
            If i < ia.Count - 1 Then uy = Math.Min(uy, ia(i + 1))
            Dim lm = CInt(Math.Ceiling(ly / lw))
            Dim um = CInt(Math.Floor(uy / lw))
            For m = lm To um
                Dim tw = m * lw
                Dim tci As New List(Of Double)(ia)
                tci(i) = tw
                Dim nw As WallResult = CalculateWall(rd3, tci, cs, rts, nux, l)
                If nw.IsValid AndAlso nw.TotalCost < bc Then bc = nw.TotalCost : bw = tw
            Next
            Return bw
        End Function
        ''' <summary>
        ''' Two passes for block 0. The first pass finds the smallest grid value that is valid and
        ''' meets the bearing thresholds. The second scans upward from that value for the cheapest
        ''' valid one. If the first pass finds nothing, the scan starts from the current value.
        ''' </summary>
        Private Function OptimizeBaseBlockWidth(ByVal ia As List(Of Double), ByVal rd3 As WallBounds, ByVal cs As SummaryTableBuilder.DesignSection, ByVal rts As CountryLookup.ProjectModel, ByVal nux As Integer, ByVal l As Integer, ByVal lw As Double) As Double
            Dim i = 0
            Dim bw As Double = ia(i)
            Dim bc As Double = BinaryResources.GetDouble(202)
            Dim nf As WallResult = CalculateWall(rd3, ia, cs, rts, nux, l)
            If nf.IsValid Then bc = nf.TotalCost
            Dim ly = rd3.LowerBounds(i)
            Dim uy = rd3.UpperBounds(i)
            ' Only a lower limit from block 1 applies here; there is no block below the base.
            If i < ia.Count - 1 Then ly = Math.Max(ly, ia(i + 1))
            Dim lm = CInt(Math.Ceiling(ly / lw))
            Dim um = CInt(Math.Floor(uy / lw))
            Dim ubw As Double = bw
            For m = lm To um
                Dim tw = m * lw
                Dim tci As New List(Of Double)(ia)
                tci(i) = tw
                Dim nw As WallResult = CalculateWall(rd3, tci, cs, rts, nux, l)
                Dim isv As Boolean = True
                If nw.HasRotationLimits Then isv = isv AndAlso nw.FSbear >= rd3.MinBearing
                If nw.HasCopeLimits Then isv = isv AndAlso nw.CopeBearingMin >= rd3.CopeBearing
                If isv AndAlso nw.IsValid Then ubw = tw : Exit For
            Next
            ' Starting the scan at ubw skips the smaller values that already failed the bearing
            ' test.
            Dim umu As Integer = CInt(Math.Ceiling(ubw / lw))
            For m = umu To um
                Dim tw = m * lw
                Dim tci As New List(Of Double)(ia)
                tci(i) = tw
                Dim nw As WallResult = CalculateWall(rd3, tci, cs, rts, nux, l)
                If nw.IsValid AndAlso nw.TotalCost < bc Then bc = nw.TotalCost : bw = tw
            Next
            Return bw
        End Function
    End Class

    Public Class GravityWallOptimizer
        ''' <summary>
        ''' Does nothing for a negative wall index, or for a wall without UseRT_Wall. The search
        ''' runs on a clone of the critical section and only for a tie-rod set whose Type matches a
        ''' resource value.
        ''' </summary>
        Public Shared Sub OptimizeGravityWall(ByRef ns As Integer, ByRef nux As Integer, ByRef rts As CountryLookup.ProjectModel)
            If nux < 0 Then Exit Sub
            Dim nsp As Integer = MOD_DesignSection.GetMyDSparent(rts.DesignSections, ns)
            Dim rr1, bt, br As Double
            If rts.DesignSections(ns).Walls(nux).MyWall.UseRT_Wall Then
                'get min fs rotation
                Dim obj1 As Integer = SummaryTableBuilder.DesignSection.ReturnCriticalDS_ToeFSrotation(rts.DesignSections, nsp, nux, rr1)
                Dim rr2 As Integer = SummaryTableBuilder.DesignSection.ReturnCriticalDS_ToeFSpass(rts.DesignSections, nsp, nux, bt)
                SummaryTableBuilder.DesignSection.ReturnCriticalDS_ToeFSbearing(rts.DesignSections, nsp, nux, br)
                Dim obj = obj1
                ' Each ReturnCriticalDS call returns a section index and writes its factor into
                ' rr1 or bt. The section with the lower of these two factors is chosen.
                If bt < rr1 Then obj = rr2

                Dim obj2 = rts.DesignSections(obj).Clone(rts)
                Dim rrt = obj2.Walls(nux).TieRods
                If rrt.Type = BinaryResources.GetInt(25) Then BlockWallOptimizerRoutine(rrt, obj2, obj, nux, rts)
            End If
        End Sub
        ''' <summary>
        ''' Builds bounds from the block data, runs OptimizeWallDK on cs, and reports the result. On
        ''' Yes, it writes the values into the project's wall entry and refreshes section nss.
        ''' </summary>
        Public Shared Sub BlockWallOptimizerRoutine(ByRef rt3 As WallStressCalculator.WallData, ByRef cs As SummaryTableBuilder.DesignSection, ByRef nss As Integer, ByRef nax As Integer, ByRef rts As CountryLookup.ProjectModel)
            Dim nd3 As New WallSearch.WallBounds()
            Dim df As Double = BinaryResources.GetDouble(43)
            Dim ht As Double = 0
            Dim gn As String
            For Each bll In rt3.Blocks
                ht += bll.Height
            Next
            ' The upper bound for every block is the total block height scaled by a resource
            ' factor.
            ht *= BinaryResources.GetDouble(17)
            For Each bll In rt3.Blocks
                nd3.Weights.Add(bll.Height)
                Dim bm2 As Double = 0
                ' bm2 is the largest horizontal cut among the block's active copes, scaled by
                ' ProjectInfo.x. It shifts both bounds up. Example: cuts 0.1 and 0.3 with x = 1
                ' add 0.3.
                If bll.CopeBottomL.Active Then bm2 = Math.Max(bm2, bll.CopeBottomL.HorizontalCut * cs.ProjectInfo.x)
                If bll.CopeBottomR.Active Then bm2 = Math.Max(bm2, bll.CopeBottomR.HorizontalCut * cs.ProjectInfo.x)
                If bll.CopeTopL.Active Then bm2 = Math.Max(bm2, bll.CopeTopL.HorizontalCut * cs.ProjectInfo.x)
                If bll.CopeTopR.Active Then bm2 = Math.Max(bm2, bll.CopeTopR.HorizontalCut * cs.ProjectInfo.x)
                nd3.LowerBounds.Add(df + bm2) : nd3.UpperBounds.Add(ht + bm2)
            Next
            ' From index 2 on, an offset on block ic shifts the bounds of block ic - 1 by -Offset
            ' times x. The shift uses Offset even when only OffsetTop is non-zero.
            If rt3.Blocks.Count > 2 Then
                For ic = 2 To rt3.Blocks.Count - 1
                    Dim ru = rt3.Blocks(ic)
                    If ru.Offset <> 0 Or ru.OffsetTop <> 0 Then
                        nd3.LowerBounds(ic - 1) += -ru.Offset * cs.ProjectInfo.x
                        nd3.UpperBounds(ic - 1) += -ru.Offset * cs.ProjectInfo.x
                    End If
                Next
            End If
            ' These overwrite the constructor defaults and are the thresholds the search and the
            ' report use.
            nd3.MinRotation = BinaryResources.GetDouble(83)
            nd3.MinSlide = BinaryResources.GetDouble(83)
            nd3.MinBearing = BinaryResources.GetDouble(11)
            nd3.CopeRotation = BinaryResources.GetDouble(681)
            nd3.CopeSlide = BinaryResources.GetDouble(681)
            nd3.CopeBearing = BinaryResources.GetDouble(681)
            Dim n1 As New WallSearch
            ' The section index nss is passed as OptimizeWallDK's l argument.
            Dim rs1 As WallSearch.WallResult = n1.OptimizeWallDK(nd3, rts, cs, nax, nss, 5)
            gn = ""
            ' The report is built from decoded resource text, the cost, each achieved minimum
            ' rounded to three decimals beside its threshold, and the block values numbered from
            ' 1.
            If rs1.IsValid Then
                gn = TextDecoder.Decode("", 61631)
                gn = gn & TextDecoder.Decode("", 61866)
                gn = gn & TextDecoder.Decode("", 61433) & rs1.TotalCost & TextDecoder.Decode("", 59001)
                If rs1.HasRotationLimits Then
                    gn = gn & TextDecoder.Decode("", 61593) & Math.Round(rs1.RotationMin, 3) & TextDecoder.Decode("", 62415) & nd3.MinRotation & "}"
                    gn = gn & TextDecoder.Decode("", 58551) & Math.Round(rs1.SlideMin, 3) & TextDecoder.Decode("", 62415) & nd3.MinSlide & "}"
                    gn = gn & TextDecoder.Decode("", 59787) & Math.Round(rs1.FSbear, 3) & TextDecoder.Decode("", 62415) & nd3.MinBearing & "}"
                End If
                If rs1.HasCopeLimits Then
                    gn = gn & TextDecoder.Decode("", 59288) & Math.Round(rs1.CopeRotationMin, 3) & TextDecoder.Decode("", 62415) & nd3.CopeRotation & "}"
                    gn = gn & TextDecoder.Decode("", 59109) & Math.Round(rs1.CopeSlideMin, 3) & TextDecoder.Decode("", 62415) & nd3.CopeSlide & "}"
                    gn = gn & TextDecoder.Decode("", 61724) & Math.Round(rs1.CopeBearingMin, 3) & TextDecoder.Decode("", 62415) & nd3.CopeBearing & "}"
                End If
                gn = gn & TextDecoder.Decode("", 59001)
                gn = gn & TextDecoder.Decode("", 63044)
                gn = gn & TextDecoder.Decode("", 58231)
                For ic = 0 To rs1.Elevations.Count - 1
                    gn = gn & TextDecoder.Decode("", 58451) & ic + 1 & TextDecoder.Decode("", 63274) & rs1.Elevations(ic) & TextDecoder.Decode("", 59001)
                Next
                ' Style 4 shows Yes and No buttons; only Yes writes the result into the project.
                If MsgBox(gn, 4, UnitConversions.AppTitle + TextDecoder.Decode("", 62300)) = MsgBoxResult.Yes Then
                    Dim wi As Integer = cs.Walls(nax).MyWall.MyRT_WallIndex
                    For ib = 0 To rts.WallDataItems(wi).Blocks.Count - 1
                        ' Each block's Btop is set to the found value, and Width moves by the same
                        ' amount, so their difference is kept.
                        Dim rv As Double = rs1.Elevations(ib) - rts.WallDataItems(wi).Blocks(ib).Btop
                        rts.WallDataItems(wi).Blocks(ib).Btop += rv
                        rts.WallDataItems(wi).Blocks(ib).Width += rv
                    Next
                    ' The project's wall path is rebuilt before it is copied into section nss.
                    ' Stages, items and surfaces are rechecked afterwards so they see the new
                    ' geometry.
                    WallStressCalculator.Set_RT_WallPath(rts.WallDataItems(wi), rts.DesignSections(nss).Walls(nax).MyWall, cs.ProjectInfo, rts)
                    WallStressCalculator.Copy_RT_Wall(rts.WallDataItems(wi), rts.DesignSections(nss).Walls(nax).TieRods)
                    WallStressCalculator.Set_RT_WallPath(cs.Walls(nax).TieRods, rts.DesignSections(nss).Walls(nax).MyWall, cs.ProjectInfo, rts)
                    StageArrayUtils.Recheck_Stages(rts.DesignSections(nss).ProjectInfo, rts.DesignSections(nss), rts)
                    StageArrayUtils.Recheck_StagesAndItems(rts.DesignSections(nss), nax, rts)
                    rts.DesignSections(nss).RecheckSurfacesAndItems(rts)
                    Exit Sub
                End If
            Else
                ' A failed search gets the same details under a different heading, shown with an
                ' OK-only box (style 0), and nothing is written back.
                gn = TextDecoder.Decode("", 61509)
                gn = gn & TextDecoder.Decode("", 61866)
                gn = gn & TextDecoder.Decode("", 61433) & rs1.TotalCost & TextDecoder.Decode("", 59001)
                If rs1.HasRotationLimits Then
                    gn = gn & TextDecoder.Decode("", 61593) & Math.Round(rs1.RotationMin, 3) & TextDecoder.Decode("", 62415) & nd3.MinRotation & "}"
                    gn = gn & TextDecoder.Decode("", 58551) & Math.Round(rs1.SlideMin, 3) & TextDecoder.Decode("", 62415) & nd3.MinSlide & "}"
                    gn = gn & TextDecoder.Decode("", 59787) & Math.Round(rs1.FSbear, 3) & TextDecoder.Decode("", 62415) & nd3.MinBearing & "}"
                End If
                If rs1.HasCopeLimits Then
                    gn = gn & TextDecoder.Decode("", 59288) & Math.Round(rs1.CopeRotationMin, 3) & TextDecoder.Decode("", 62415) & nd3.CopeRotation & "}"
                    gn = gn & TextDecoder.Decode("", 59109) & Math.Round(rs1.CopeSlideMin, 3) & TextDecoder.Decode("", 62415) & nd3.CopeSlide & "}"
                    gn = gn & TextDecoder.Decode("", 61724) & Math.Round(rs1.CopeBearingMin, 3) & TextDecoder.Decode("", 62415) & nd3.CopeBearing & "}"
                End If
                gn = gn & TextDecoder.Decode("", 59001)
                gn = gn & TextDecoder.Decode("", 63044)
                For ic = 0 To rs1.Elevations.Count - 1
                    gn = gn & TextDecoder.Decode("", 58451) & ic + 1 & TextDecoder.Decode("", 63274) & rs1.Elevations(ic) & TextDecoder.Decode("", 59001)
                Next
                MsgBox(gn, 0, UnitConversions.AppTitle + TextDecoder.Decode("", 62347))
            End If
        End Sub
    End Class
End Module
