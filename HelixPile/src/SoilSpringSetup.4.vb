' Recomputes the earth-pressure values held in a wall model's soil springs at one analysis stage,
' writing them into the spring objects in place. The two MODIFY_WALLsprings routines share one
' shape. Each exits unless soilChanges holds an entry whose VAR equals its own resource code, then
' walks every change and every node, matching the node's A-side and B-side springs by soil index
' or layer id. For each match it calls SoilSpringPressuresKp or SoilSpringPressuresKa on the
' active spring, the passive spring or both, chosen from the change's t_relativ value and the
' stage's DR_Side. SetActBelowExcNYCDEP rewrites springs from the node found by
' WallDesign.Find_iExc to the last node through SetSpringSactOnly, then passes the model to
' Drive_Ka_BelowSubgrade.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Side of a soil change (SoilChange.TYPE): -1 upper side, 0 both sides, 1 lower side.
    ''' </summary>
    Public Enum t_relativ
        ''' <summary>
        ''' Under the selection logic below, with DR_Side -1 only active springs are recomputed,
        ''' with DR_Side 1 only passive ones, and with DR_Side 0 both.
        ''' </summary>
        less = -1
        ''' <summary>
        ''' Recomputes both active and passive springs whatever DR_Side holds.
        ''' </summary>
        similar = 0
        ''' <summary>
        ''' Mirror of less: DR_Side -1 updates only passive springs, DR_Side 1 only active ones, and
        ''' DR_Side 0 both.
        ''' </summary>
        more = 1
    End Enum

    ''' <summary>
    ''' Recomputes spring pressures at stage WIN for every node whose soil or layer matches a change
    ''' from soilChanges. Each change is applied in list order, so a later matching change at the same
    ''' node overwrites an earlier one.
    ''' </summary>
    Public Sub MODIFY_WALLsprings_ChangeKp(ByRef Windex As Int32, ByRef m As WallAnalysis.WallSolver, ByRef WIN As Int32, ByRef soilChanges As List(Of SoilChangeFunctions.SoilChange), ByRef EP As StageListHelpers.StageSettings, ByRef Stage As Int32, ByRef SOILS As List(Of EarthPressure.SoilLayer2), ByRef IO As ProjectInfoHelper.ProjectInfo2, ByVal undrained As Boolean, ByRef sng As WallAnalysis.RetainingWall, Optional ByVal multiplier As Double = 1)

        ' Returns before the model is read or any array is allocated.
        If soilChanges.Count = 0 Then Exit Sub
        ' VB array bounds are inclusive, so each array has NodeCount()+1 entries, one for every
        ' node index 0..NodeCount().
        Dim soilType0A(m.NodeCount()) As Boolean, soilType0B(m.NodeCount()) As Boolean
        ' An exception anywhere in this block ends the update and is passed to the caller. Springs already
        ' recomputed keep their new values, and the remaining nodes and changes are not processed.
        Try
            'πρώτον πρέπει να προσδιοριστεί εαν έχουν προκύψει αλλαγές στο σύστημα αναρτήρων, 
            'για αυτό τον λόγο θα πρέπει να κοιτάξουμε τακινήσεις που είναι πριν από το συγκεκριμένο στάδιο

            'κατ΄αρχήν θα πρέπει να εντοπίσουμε τις κατηγορίες των Kp που έχουν αλλάξει. Μόνο αυτές θα πρέπει να ανανεωθούν

            Dim iend = soilChanges.Count - 1, ires As Boolean
            If iend < 0 Then Exit Sub
            Dim j As Int32

            ' Reads node 0's spring, so the model must hold at least one node before this runs.
            Dim n = m.ActiveSpringsA(0).IsActive.GetUpperBound(0)
            For i As Integer = 0 To iend
                ' Pre-scan so that a list holding no change of this kind returns before any
                ' per-node work.
                If soilChanges(i).VAR = BinaryResources.GetInt(17) Then ires = True : Exit For
            Next

            If Not ires Then Exit Sub

            ' Divisor comes from the shared resource table; the result is passed unchanged to
            ' every pressure call below.
            Dim SuSp As Double = sng.adhesionPerSu / BinaryResources.GetDouble(88)

            Dim horizontal As Boolean(,)
            Dim vertical As Boolean(,)
            Dim starboard As Boolean(,)
            Dim aft As Boolean(,)

            ' Each array gets (NodeCount()+1) by (n+1) cells, where n is the upper bound of a
            ' spring's IsActive array.
            ReDim horizontal(m.NodeCount(), n), vertical(m.NodeCount(), n), starboard(m.NodeCount(), n), aft(m.NodeCount(), n)

            For i = 0 To m.NodeCount()
                ' SoilIndex(WIN) must be a valid position in SOILS for every node on both sides,
                ' or the indexer throws and the update stops.
                If SOILS(m.ActiveSpringsA(i).SoilIndex(WIN)).SoilType = 0 Then soilType0A(i) = True
                If SOILS(m.ActiveSpringsB(i).SoilIndex(WIN)).SoilType = 0 Then soilType0B(i) = True
            Next

            For i = 0 To iend

                ' Changes of another kind are skipped through label 3443, which moves on to the
                ' next change.
                If soilChanges(i).VAR <> BinaryResources.GetInt(17) Then GoTo 3443
                ' A change that does not apply to this Windex is skipped whole, for every node.
                If SoilChangeIsApplicableToWindex(Windex, soilChanges(i)) = False Then GoTo 3443

                For j = 0 To m.NodeCount()

                    ' The match key is the soil index, or the layer id when IsAppliedToLayer is
                    ' set; the A-side spring's value at stage WIN is compared.
                    If soilChanges(i).IsAppliedToLayer = False Then
                        ' Jumping to 455 skips only side A, so side B of the same node is still
                        ' tested and a node can end up updated on one side only.
                        If soilChanges(i).Soil_Index <> m.ActiveSpringsA(j).SoilIndex(WIN) Then GoTo 455
                    Else
                        If soilChanges(i).nLayer <> m.ActiveSpringsA(j).LayerIds(WIN) Then GoTo 455
                    End If
                    'go only for links containing the soil which has been changeed

                    If WIN >= soilChanges(i).nACT And WIN <= soilChanges(i).nFIN Then


                        ' Reached only when WIN lies in the inclusive range nACT..nFIN; for
                        ' example, nACT=2 and nFIN=4 apply at stages 2, 3 and 4 but not at 5.
                        Dim theVal As Double
                        theVal = soilChanges(i).VAL

                        ' A TYPE outside -1..1, or a DR_Side outside -1..1 under less or more,
                        ' matches no branch and leaves the springs as they were.
                        Select Case soilChanges(i).TYPE

                            Case t_relativ.less
                                If EP.DR_Side = -1 Then
                                    ' Active springs are always paired with the node's AtRestV and
                                    ' AtRestT values at stage WIN, and passive springs with
                                    ' ResultsRa and AtRestU.
                                    SoilSpringPressuresKp(WIN, m.ActiveSpringsA(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 0 Then
                                    SoilSpringPressuresKp(WIN, m.ActiveSpringsA(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                    SoilSpringPressuresKp(WIN, m.PassiveSpringsA(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 1 Then
                                    SoilSpringPressuresKp(WIN, m.PassiveSpringsA(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)
                                End If

                            Case t_relativ.similar
                                SoilSpringPressuresKp(WIN, m.ActiveSpringsA(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                SoilSpringPressuresKp(WIN, m.PassiveSpringsA(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                            Case t_relativ.more
                                If EP.DR_Side = -1 Then
                                    ' Example: TYPE more with DR_Side -1 recomputes only
                                    ' PassiveSpringsA(j), while TYPE less with the same DR_Side
                                    ' recomputes only ActiveSpringsA(j).
                                    SoilSpringPressuresKp(WIN, m.PassiveSpringsA(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 0 Then
                                    SoilSpringPressuresKp(WIN, m.ActiveSpringsA(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                    SoilSpringPressuresKp(WIN, m.PassiveSpringsA(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 1 Then
                                    SoilSpringPressuresKp(WIN, m.ActiveSpringsA(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)

                                End If

                        End Select

                    End If

455:

                    ' Side B is matched with the same rules, against ActiveSpringsB's soil index
                    ' or layer id, and this match also governs PassiveSpringsB.
                    If soilChanges(i).IsAppliedToLayer = False Then
                        If soilChanges(i).Soil_Index <> m.ActiveSpringsB(j).SoilIndex(WIN) Then GoTo 456
                    Else
                        If soilChanges(i).nLayer <> m.ActiveSpringsB(j).LayerIds(WIN) Then GoTo 456
                    End If

                    ' Same inclusive stage window as side A; both tests are evaluated because And
                    ' does not short-circuit.
                    If WIN >= soilChanges(i).nACT And WIN <= soilChanges(i).nFIN Then

                        Dim theVal As Double
                        theVal = soilChanges(i).VAL

                        Select Case soilChanges(i).TYPE

                            Case t_relativ.less
                                If EP.DR_Side = -1 Then
                                    ' The B-side calls read the same row j of AtRestV, AtRestT,
                                    ' ResultsRa and AtRestU as the A-side calls.
                                    SoilSpringPressuresKp(WIN, m.ActiveSpringsB(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 0 Then
                                    SoilSpringPressuresKp(WIN, m.ActiveSpringsB(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                    SoilSpringPressuresKp(WIN, m.PassiveSpringsB(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 1 Then
                                    SoilSpringPressuresKp(WIN, m.PassiveSpringsB(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                End If

                            Case t_relativ.similar
                                SoilSpringPressuresKp(WIN, m.ActiveSpringsB(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                SoilSpringPressuresKp(WIN, m.PassiveSpringsB(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                            Case t_relativ.more
                                If EP.DR_Side = -1 Then
                                    SoilSpringPressuresKp(WIN, m.PassiveSpringsB(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 0 Then
                                    SoilSpringPressuresKp(WIN, m.ActiveSpringsB(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                    SoilSpringPressuresKp(WIN, m.PassiveSpringsB(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 1 Then
                                    SoilSpringPressuresKp(WIN, m.ActiveSpringsB(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)

                                End If

                        End Select

                    End If

456:
                Next
3443:
            Next


        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Same traversal, matching and side selection as MODIFY_WALLsprings_ChangeKp, but it acts only
    ''' on changes whose VAR equals BinaryResources.GetInt(16) and calls SoilSpringPressuresKa. A
    ''' later matching change at the same node overwrites an earlier one, and an exception ends the
    ''' update with the springs already recomputed kept.
    ''' </summary>
    Public Sub MODIFY_WALLsprings_ChangeKa(ByRef Windex As Int32, ByRef m As WallAnalysis.WallSolver, ByRef WIN As Int32, ByRef soilChanges As List(Of SoilChangeFunctions.SoilChange), ByRef EP As StageListHelpers.StageSettings, ByRef Stage As Int32, ByRef SOILS As List(Of EarthPressure.SoilLayer2), ByRef IO As ProjectInfoHelper.ProjectInfo2, ByVal undrained As Boolean, ByRef sng As WallAnalysis.RetainingWall, Optional ByVal multiplier As Double = 1)

        ' Equivalent to an empty-list test; returns before the model is read.
        If soilChanges.Count - 1 < 0 Then Exit Sub
        Dim soilType0A(m.NodeCount()) As Boolean, soilType0B(m.NodeCount()) As Boolean
        Try
            'πρώτον πρέπει να προσδιοριστεί εαν έχουν προκύψει αλλαγές στο σύστημα αναρτήρων, 
            'για αυτό τον λόγο θα πρέπει να κοιτάξουμε τακινήσεις που είναι πριν από το συγκεκριμένο στάδιο

            Dim iend = soilChanges.Count - 1, ires As Boolean
            If iend < 0 Then Exit Sub
            Dim j As Int32

            Dim n = m.ActiveSpringsA(0).IsActive.GetUpperBound(0)
            For i As Integer = 0 To iend
                ' Stops at the first change of this kind; only its presence matters here.
                If soilChanges(i).VAR = BinaryResources.GetInt(16) Then ires = True : Exit For
            Next

            If Not ires Then Exit Sub

            ' Computed exactly as in the Kp routine and passed unchanged to every call.
            Dim SuSp As Double = sng.adhesionPerSu / BinaryResources.GetDouble(88)

            Dim horizontal As Boolean(,)
            Dim vertical As Boolean(,)
            Dim starboard As Boolean(,)
            Dim aft As Boolean(,)

            ReDim horizontal(m.NodeCount(), n), vertical(m.NodeCount(), n), starboard(m.NodeCount(), n), aft(m.NodeCount(), n)

            For i = 0 To m.NodeCount()
                If SOILS(m.ActiveSpringsA(i).SoilIndex(WIN)).SoilType = 0 Then soilType0A(i) = True
                If SOILS(m.ActiveSpringsB(i).SoilIndex(WIN)).SoilType = 0 Then soilType0B(i) = True
            Next

            For i = 0 To iend

                ' Non-matching kinds and changes not applicable to Windex go straight to the next
                ' change.
                If soilChanges(i).VAR <> BinaryResources.GetInt(16) Then GoTo 3443
                If SoilChangeIsApplicableToWindex(Windex, soilChanges(i)) = False Then GoTo 3443

                For j = 0 To m.NodeCount()

                    If soilChanges(i).IsAppliedToLayer = False Then
                        If soilChanges(i).Soil_Index <> m.ActiveSpringsA(j).SoilIndex(WIN) Then GoTo 455
                    Else
                        If soilChanges(i).nLayer <> m.ActiveSpringsA(j).LayerIds(WIN) Then GoTo 455
                    End If

                    ' Inclusive stage window nACT..nFIN, as in the Kp routine.
                    If WIN >= soilChanges(i).nACT And WIN <= soilChanges(i).nFIN Then

                        Dim theVal As Double
                        theVal = soilChanges(i).VAL

                        Select Case soilChanges(i).TYPE

                            ' With DR_Side -1 only the active spring is recomputed, with 0 both,
                            ' and with 1 only the passive spring.
                            Case t_relativ.less
                                If EP.DR_Side = -1 Then
                                    SoilSpringPressuresKa(WIN, m.ActiveSpringsA(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 0 Then
                                    SoilSpringPressuresKa(WIN, m.ActiveSpringsA(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                    SoilSpringPressuresKa(WIN, m.PassiveSpringsA(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 1 Then
                                    SoilSpringPressuresKa(WIN, m.PassiveSpringsA(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                End If

                            Case t_relativ.similar
                                SoilSpringPressuresKa(WIN, m.ActiveSpringsA(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                SoilSpringPressuresKa(WIN, m.PassiveSpringsA(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                            Case t_relativ.more
                                If EP.DR_Side = -1 Then
                                    SoilSpringPressuresKa(WIN, m.PassiveSpringsA(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 0 Then
                                    SoilSpringPressuresKa(WIN, m.ActiveSpringsA(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                    SoilSpringPressuresKa(WIN, m.PassiveSpringsA(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 1 Then
                                    SoilSpringPressuresKa(WIN, m.ActiveSpringsA(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)

                                End If

                        End Select

                    End If

455:

                    ' Side B is reached even when side A did not match, so each side of a node is
                    ' filtered on its own.
                    If soilChanges(i).IsAppliedToLayer = False Then
                        If soilChanges(i).Soil_Index <> m.ActiveSpringsB(j).SoilIndex(WIN) Then GoTo 456
                    Else
                        If soilChanges(i).nLayer <> m.ActiveSpringsB(j).LayerIds(WIN) Then GoTo 456
                    End If


                    If WIN >= soilChanges(i).nACT And WIN <= soilChanges(i).nFIN Then

                        Dim theVal As Double
                        theVal = soilChanges(i).VAL

                        Select Case soilChanges(i).TYPE

                            Case t_relativ.less
                                If EP.DR_Side = -1 Then
                                    SoilSpringPressuresKa(WIN, m.ActiveSpringsB(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 0 Then
                                    SoilSpringPressuresKa(WIN, m.ActiveSpringsB(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                    SoilSpringPressuresKa(WIN, m.PassiveSpringsB(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 1 Then
                                    SoilSpringPressuresKa(WIN, m.PassiveSpringsB(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                End If

                            Case t_relativ.similar
                                SoilSpringPressuresKa(WIN, m.ActiveSpringsB(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                SoilSpringPressuresKa(WIN, m.PassiveSpringsB(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                            Case t_relativ.more
                                If EP.DR_Side = -1 Then
                                    SoilSpringPressuresKa(WIN, m.PassiveSpringsB(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 0 Then
                                    SoilSpringPressuresKa(WIN, m.ActiveSpringsB(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)
                                    SoilSpringPressuresKa(WIN, m.PassiveSpringsB(j), m.ResultsRa(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestU(j, WIN), IO, multiplier)

                                ElseIf EP.DR_Side = 1 Then
                                    SoilSpringPressuresKa(WIN, m.ActiveSpringsB(j), m.AtRestV(j, WIN), EP, SuSp, False, Nothing, theVal, undrained, m.AtRestT(j, WIN), IO, multiplier)

                                End If

                        End Select

                    End If

456:
                Next
3443:
            Next


        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites pressures from the excavation node down to the last node. When iStage &lt;= 0 it
    ''' rewrites active springs on both sides, otherwise passive springs on both sides, then always
    ''' calls Drive_Ka_BelowSubgrade for stage Win.
    ''' </summary>
    Public Sub SetActBelowExcNYCDEP(ByRef m As WallAnalysis.WallSolver, ByRef Win As Int32, ByRef Ka As Double, ByRef iStage As Int32,
                                ByRef EP As StageListHelpers.StageSettings, ByRef WTT As WallAnalysis.RetainingWall)

        ' The returned node index is the first node rewritten; every node from it to NodeCount()
        ' is processed.
        Dim iExc As Int32 = WallDesign.Find_iExc(m, EP)

        ' A zero or negative index ends the routine before any spring is changed, and
        ' Drive_Ka_BelowSubgrade is not called.
        If iExc <= 0 Then Exit Sub

        Dim phia, phis As Double
        ' Both angles start from the same resource value and differ only when the wall is
        ' inclined.
        phia = BinaryResources.GetDouble(12)
        phis = BinaryResources.GetDouble(12)
        'beta if wall is included

        If WTT.WallIsInclined = True Then
            ' BetaWall, scaled by the ratio of two resource constants, is added to the active
            ' angle and subtracted from the other, so the two move apart by equal amounts.
            phia = phia + WTT.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            phis = phis - WTT.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        End If

        'now extends
        If iStage <= 0 Then
            ' Stage 0 or below: active springs on both sides use the node's ResultsRa value at Win
            ' with phia.
            For i = iExc To m.NodeCount()
                SetSpringSactOnly(Win, m.ActiveSpringsA(i), m.ResultsRa(i, Win), phia, Ka, BinaryResources.GetDouble(8))
                SetSpringSactOnly(Win, m.ActiveSpringsB(i), m.ResultsRa(i, Win), phia, Ka, BinaryResources.GetDouble(8))
            Next
        Else
            ' Later stages: passive springs on both sides use the node's AtRestV value at Win with
            ' phis.
            For i = iExc To m.NodeCount()
                SetSpringSactOnly(Win, m.PassiveSpringsA(i), m.AtRestV(i, Win), phis, Ka, BinaryResources.GetDouble(8))
                SetSpringSactOnly(Win, m.PassiveSpringsB(i), m.AtRestV(i, Win), phis, Ka, BinaryResources.GetDouble(8))
            Next
        End If

        ' Runs after the spring loop on both branches, so it sees the values just written.
        Drive_Ka_BelowSubgrade(Win, iStage, m)

    End Sub

    ''' <summary>
    ''' Stores a pressure in Spr.Porosity(Win): a Coulomb factor from EarthPressure.Coulomb_Ka times
    ''' Z, less a cohesion term, with the result floored from below. Both callers in this module
    ''' pass BinaryResources.GetDouble(8) as Su.
    ''' </summary>
    Public Sub SetSpringSactOnly(ByRef Win As Int32, ByRef Spr As SoilMath.SoilData2, ByRef Z As Double, ByRef phi As Double, ByRef Ka As Double, ByRef Su As Double)

        ' Factor from the spring's VoidRatio at stage Win together with the given phi and Ka; the
        ' two True flags are passed as they stand.
        Dim fKa As Double = EarthPressure.Coulomb_Ka(Spr.VoidRatio(Win), phi, Ka, BinaryResources.GetDouble(8), True, True)

        ' The first term grows linearly with Z; the second scales with the spring's Cohesion at
        ' Win and with a power of fKa*(constant + Su), so for the same inputs a larger cohesion
        ' lowers the result.
        Spr.Porosity(Win) = fKa * Z - BinaryResources.GetDouble(11) * Spr.Cohesion(Win) * (fKa * (BinaryResources.GetDouble(9) + Su)) ^ BinaryResources.GetDouble(17)

        ' When the cohesion term exceeds fKa*Z the difference is negative, and Math.Max replaces
        ' it with GetDouble(8) whenever that constant is larger; for example, 30 - 40 = -10 is
        ' raised to the floor.
        Spr.Porosity(Win) = Math.Max(BinaryResources.GetDouble(8), Spr.Porosity(Win))


    End Sub

End Module
