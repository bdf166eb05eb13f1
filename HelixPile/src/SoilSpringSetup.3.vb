Partial Module SoilSpringSetup
    ''' <summary>
    ''' Applies the soil changes in Change that concern wall wallIndex to the spring sets of wall,
    ''' both sides A and B. The work runs in five passes in a fixed order. Pass one writes e, pass
    ''' two writes c, pass three sets the undrained flags, then a recompute runs over soil type 1
    ''' springs, and passes four and five set c for undrained springs. The wall's spring arrays are
    ''' changed in place.
    ''' </summary>
    Public Sub MODIFY_WALLsprings_Change(ByRef wallIndex As Integer,
                                         ByRef wall As WallAnalysis.WallSolver,
                                         ByRef Change As List(Of SoilChangeFunctions.SoilChange),
                                         ByRef nodes As List(Of StageListHelpers.StageSettings),
                                         ByRef CaseIndex As Integer,
                                         ByRef X2ORActivexSoils_List As List(Of EarthPressure.SoilLayer2),
                                         ByRef AM As ProjectInfoHelper.ProjectInfo2,
                                         Optional ByRef extraSoils As List(Of EarthPressure.SoilLayer2) = Nothing
                                         )
        ' Declared outside the Try, but only pass three writes or reads it.
        Dim PosFixOnActive_Sign1 As Boolean
        ' With no changes the routine returns at once, and the undrained recompute below does not
        ' run either.
        If Change.Count = 0 Then Exit Sub
        ' These counters are shared by every pass, and each For reassigns them, so no pass depends
        ' on a counter left by an earlier one. lastDepth is assigned inside the Try.
        Dim depthIdx, springIdx, nodeIdx, changeIdx, lastDepth As Integer
        ' lastNode is -1 for an empty nodes list. In that case the node loops do nothing, and the
        ' depth loop fails on its first nodes lookup.
        Dim lastNode As Integer = nodes.Count - 1
        ' springIdx runs 0 To wall.NodeCount inclusive, so every spring list on both sides needs
        ' NodeCount + 1 entries. soilType1A and soilType1B mark the side A and side B springs
        ' whose soil has SoilType 1. Only these take part in the undrained flags and the
        ' recompute.
        Dim soilType1A(wall.NodeCount, lastNode) As Boolean
        Dim soilType1B(wall.NodeCount, lastNode) As Boolean
        ' Any exception in the body is caught and dropped. Spring values written before the
        ' failure stay as written, and the caller gets no sign that the routine stopped early.
        Try
            Dim lastChange As Integer = Change.Count - 1
            If lastChange < 0 Then Exit Sub
            ' Every e, c, SoilIndex and d array on both sides is indexed up to this bound, so all
            ' must share it. wall.ActiveSpringsA must hold at least one spring.
            lastDepth = wall.ActiveSpringsA(0).IsActive.GetUpperBound(0)

            ' Filled once before any pass and only read afterwards, so every pass makes the same
            ' side choice at a given depth.
            Dim Modifierd_Actives(lastDepth) As Integer
            ' Scratch values with different meanings per pass. In pass one t1y holds a kept e. In
            ' the recompute f12l, t1y and f1l hold F_Su, F_C and F_Fr, and f1y the angle written
            ' to e. In passes four and five f1l holds the change's c value.
            Dim f12l, f1l, f1y, t1y, SKASMAconst As Double
            SKASMAconst = BinaryResources.GetDouble(86)
            ' The x flags drive ActiveSpringsA, the z flags PassiveSpringsA, the xZ flags
            ' ActiveSpringsB and the zZ flags PassiveSpringsB. All start False, so a SoilType 1
            ' spring counts as not undrained unless a step below sets its flag.
            Dim UndrainedFixOnActivex(wall.NodeCount, lastDepth), UndrainedFixOnActivexZ(wall.NodeCount, lastDepth), UndrainedFixOnActivez(wall.NodeCount, lastDepth), UndrainedFixOnActivezZ(wall.NodeCount, lastDepth) As Boolean
            ' From here on SKASMAconst holds AM.Offset, and every c value written by this routine
            ' is scaled by it.
            SKASMAconst = AM.Offset

            ' Modifierd_Actives takes one value per depth. It is -1 when the last point of the
            ' left surface lies above the first point of the right surface, 1 when it lies below,
            ' and 0 when they are level. For example, Y1 = 5.0 and Y2 = 3.0 give -1. Level means
            ' exact Double equality, so a tiny difference already counts as -1 or 1.
            For depthIdx = 0 To lastDepth
                ' nodes is indexed by depthIdx here. Later loops index the node-sized arrays by
                ' depth and the depth-sized arrays by node, so nodes.Count - 1 must equal
                ' lastDepth. With any other count an index error ends the routine in the Catch,
                ' with springs partly updated.
                Dim Y1 As Double = nodes(depthIdx).LeftSurface(nodes(depthIdx).LeftSurface.GetUpperBound(0)).Y
                Dim Y2 As Double = nodes(depthIdx).RightSurface(0).Y
                If Y1 > Y2 Then
                    Modifierd_Actives(depthIdx) = -1
                ElseIf Y1 < Y2 Then
                    Modifierd_Actives(depthIdx) = 1
                Else
                    Modifierd_Actives(depthIdx) = 0
                End If
            Next

            ' The SoilType 1 marks are built once from SoilIndex as it stands on entry. The passes
            ' write only e and c, never SoilIndex, so the marks stay valid to the end.
            For nodeIdx = 0 To lastNode
                For springIdx = 0 To wall.NodeCount
                    ' SoilIndex values are used as indices into X2ORActivexSoils_List, so each
                    ' must be a valid position in that list or the routine ends in the Catch.
                    If X2ORActivexSoils_List(wall.ActiveSpringsA(springIdx).SoilIndex(nodeIdx)).SoilType = 1 Then soilType1A(springIdx, nodeIdx) = True
                    If X2ORActivexSoils_List(wall.ActiveSpringsB(springIdx).SoilIndex(nodeIdx)).SoilType = 1 Then soilType1B(springIdx, nodeIdx) = True
                Next
            Next

            ' Pass one handles changes whose VAR equals BinaryResources.GetInt(15) and writes e as
            ' VAL * GetDouble(10) / GetDouble(90). Changes are applied in list order, so a later
            ' change overwrites an earlier one on the same spring and depth.
            For changeIdx = 0 To lastChange
                ' Changes that SoilChangeIsApplicableToWindex rejects for wallIndex are skipped,
                ' along with every one of their values.
                If SoilChangeIsApplicableToWindex(wallIndex, Change(changeIdx)) Then
                    ' Applicability is checked before VAR here and in pass two, and after VAR in
                    ' passes three to five. Both must hold in every pass.
                    If Change(changeIdx).VAR = BinaryResources.GetInt(15) Then
                        For nodeIdx = 0 To lastNode
                            For springIdx = 0 To wall.NodeCount
                                ' A spring matches either by soil index or by layer number d,
                                ' chosen by IsAppliedToLayer. The match is tested at nodeIdx,
                                ' while the depths written come from nACT and ActiveUntil. A
                                ' spring that matches at several nodes gets the same values again,
                                ' so the result does not depend on how many nodes match.
                                If Change(changeIdx).IsAppliedToLayer = False Then
                                    ' A side A mismatch jumps to the side B test instead of
                                    ' skipping the spring, because side B may hold the matching
                                    ' soil.
                                    If Change(changeIdx).Soil_Index <> wall.ActiveSpringsA(springIdx).SoilIndex(nodeIdx) Then GoTo PRDACH
                                Else
                                    If Change(changeIdx).nLayer <> wall.ActiveSpringsA(springIdx).d(nodeIdx) Then GoTo PRDACH
                                End If
                                ' The depth range runs from nACT up to ActiveUntil, cut at
                                ' lastDepth. For example, nACT 2, ActiveUntil 10 and lastDepth 6
                                ' give depths 2 to 6. When nACT is above the cut, nothing is
                                ' written.
                                For depthIdx = Change(changeIdx).nACT To Math.Min(Change(changeIdx).nFIN, lastDepth)
                                    ' TYPE and Modifierd_Actives together pick the spring set.
                                    ' TYPE 0 always writes both sets, and a level depth (0) writes
                                    ' both for every TYPE. At -1, TYPE -1 writes the active set
                                    ' and TYPE 1 the passive set. At 1 the choice is reversed.
                                    Select Case Change(changeIdx).TYPE
                                        ' A TYPE other than -1, 0 or 1 matches no Case, so a
                                        ' matching change writes nothing in this pass.
                                        Case -1
                                            If Modifierd_Actives(depthIdx) = -1 Then
                                                ' The passive value read before the write is written
                                                ' back, so after this branch the passive entry holds
                                                ' the value it had before the change.
                                                t1y = wall.PassiveSpringsA(springIdx).e(depthIdx)
                                                ' e is stored with the same GetDouble(10) /
                                                ' GetDouble(90) factor that the recompute applies to
                                                ' FrictionAngle, so both writers of e use one form.
                                                wall.ActiveSpringsA(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                wall.PassiveSpringsA(springIdx).e(depthIdx) = t1y
                                            ElseIf Modifierd_Actives(depthIdx) = 0 Then
                                                ' Level depth: both sets of side A take the new e,
                                                ' whatever TYPE is.
                                                wall.ActiveSpringsA(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                wall.PassiveSpringsA(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                            ElseIf Modifierd_Actives(depthIdx) = 1 Then
                                                ' Mirror case: the active value is kept and only the
                                                ' passive one takes the change.
                                                t1y = wall.ActiveSpringsA(springIdx).e(depthIdx)
                                                wall.PassiveSpringsA(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                wall.ActiveSpringsA(springIdx).e(depthIdx) = t1y
                                            End If
                                        Case 0
                                            wall.ActiveSpringsA(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                            wall.PassiveSpringsA(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                        ' TYPE 1 at -1: only the passive entry is written, and the
                                        ' active entry keeps its value.
                                        Case 1
                                            If Modifierd_Actives(depthIdx) = -1 Then
                                                t1y = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                f12l = wall.ActiveSpringsA(springIdx).e(depthIdx)
                                                wall.PassiveSpringsA(springIdx).e(depthIdx) = t1y
                                            ElseIf Modifierd_Actives(depthIdx) = 0 Then
                                                wall.ActiveSpringsA(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                wall.PassiveSpringsA(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                            ElseIf Modifierd_Actives(depthIdx) = 1 Then
                                                ' TYPE 1 at 1: only the active entry takes the new
                                                ' e.
                                                t1y = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                f12l = wall.PassiveSpringsA(springIdx).e(depthIdx)
                                                wall.ActiveSpringsA(springIdx).e(depthIdx) = t1y
                                            End If
                                    End Select
                                Next
' Reached after side A either by falling through or by the jump on a mismatch. Side B is matched
' and written on its own, by the same rules as side A.
PRDACH:
                                If Change(changeIdx).IsAppliedToLayer = False Then
                                    ' A side B mismatch moves on to the next springIdx, since side
                                    ' A was already handled.
                                    If Change(changeIdx).Soil_Index <> wall.ActiveSpringsB(springIdx).SoilIndex(nodeIdx) Then Continue For
                                Else
                                    If Change(changeIdx).nLayer <> wall.ActiveSpringsB(springIdx).d(nodeIdx) Then Continue For
                                End If
                                ' Side B uses the same clamped range and the same
                                ' Modifierd_Actives entry per depth as side A.
                                For depthIdx = Change(changeIdx).nACT To Math.Min(Change(changeIdx).nFIN, lastDepth)
                                    Select Case Change(changeIdx).TYPE
                                        Case -1
                                            Select Case Modifierd_Actives(depthIdx)
                                                Case -1
                                                    ' Same keep-and-write-back as on side A: only the
                                                    ' active B entry takes the change.
                                                    t1y = wall.PassiveSpringsB(springIdx).e(depthIdx)
                                                    wall.ActiveSpringsB(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                    wall.PassiveSpringsB(springIdx).e(depthIdx) = t1y
                                                Case 0
                                                    wall.ActiveSpringsB(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                    wall.PassiveSpringsB(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                Case 1
                                                    t1y = wall.ActiveSpringsB(springIdx).e(depthIdx)
                                                    wall.PassiveSpringsB(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                    wall.ActiveSpringsB(springIdx).e(depthIdx) = t1y
                                            End Select
                                        Case 0
                                            wall.ActiveSpringsB(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                            wall.PassiveSpringsB(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                        Case 1
                                            Select Case Modifierd_Actives(depthIdx)
                                                Case -1
                                                    t1y = wall.ActiveSpringsB(springIdx).e(depthIdx)
                                                    wall.PassiveSpringsB(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                    wall.ActiveSpringsB(springIdx).e(depthIdx) = t1y
                                                Case 0
                                                    wall.ActiveSpringsB(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                    wall.PassiveSpringsB(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                Case 1
                                                    t1y = wall.PassiveSpringsB(springIdx).e(depthIdx)
                                                    wall.ActiveSpringsB(springIdx).e(depthIdx) = Change(changeIdx).VAL * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                                                    wall.PassiveSpringsB(springIdx).e(depthIdx) = t1y
                                            End Select
                                    End Select
                                Next
                            Next
                        Next
                    End If
                End If
            Next


            ' Pass two handles changes whose VAR equals BinaryResources.GetInt(2) and writes c as
            ' VAL * SKASMAconst, with the same side choice as pass one. For example, VAL 20 with
            ' SKASMAconst 1.5 gives 30. Only c is written, so e values from pass one stay.
            For changeIdx = 0 To lastChange
                If SoilChangeIsApplicableToWindex(wallIndex, Change(changeIdx)) Then
                    ' Each pass filters on its own VAR value. A change with VAR GetInt(23) is read
                    ' twice, by pass three for the flag and by pass four for c.
                    If Change(changeIdx).VAR = BinaryResources.GetInt(2) Then
                        For nodeIdx = 0 To lastNode
                            For springIdx = 0 To wall.NodeCount
                                If Change(changeIdx).IsAppliedToLayer = False Then
                                    ' A side A mismatch jumps to the side B test, as in pass one.
                                    If Change(changeIdx).Soil_Index <> wall.ActiveSpringsA(springIdx).SoilIndex(nodeIdx) Then GoTo PRDACH2
                                Else
                                    If Change(changeIdx).nLayer <> wall.ActiveSpringsA(springIdx).d(nodeIdx) Then GoTo PRDACH2
                                End If
                                For depthIdx = Change(changeIdx).nACT To Math.Min(Change(changeIdx).nFIN, lastDepth)
                                    Select Case Change(changeIdx).TYPE
                                        ' Unlike pass one, nothing is read and written back,
                                        ' because the set not chosen is simply left alone.
                                        Case -1
                                            Select Case Modifierd_Actives(depthIdx)
                                                Case -1
                                                    ' c is written on the same SKASMAconst scale that
                                                    ' the recompute uses for the undrained value and for
                                                    ' Cohesion.
                                                    wall.ActiveSpringsA(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                Case 0
                                                    wall.ActiveSpringsA(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                    wall.PassiveSpringsA(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                Case 1
                                                    wall.PassiveSpringsA(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                            End Select
                                        Case 0
                                            wall.ActiveSpringsA(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                            wall.PassiveSpringsA(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                        Case 1
                                            Select Case Modifierd_Actives(depthIdx)
                                                Case -1
                                                    wall.PassiveSpringsA(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                Case 0
                                                    wall.ActiveSpringsA(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                    wall.PassiveSpringsA(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                Case 1
                                                    wall.ActiveSpringsA(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                            End Select
                                    End Select
                                Next
' Side B of pass two, reached by fall-through or by the jump on a side A mismatch, and matched on
' its own.
PRDACH2:
                                If Change(changeIdx).IsAppliedToLayer = False Then
                                    If Change(changeIdx).Soil_Index <> wall.ActiveSpringsB(springIdx).SoilIndex(nodeIdx) Then Continue For
                                Else
                                    If Change(changeIdx).nLayer <> wall.ActiveSpringsB(springIdx).d(nodeIdx) Then Continue For
                                End If
                                For depthIdx = Change(changeIdx).nACT To Math.Min(Change(changeIdx).nFIN, lastDepth)
                                    Select Case Change(changeIdx).TYPE
                                        Case -1
                                            Select Case Modifierd_Actives(depthIdx)
                                                Case -1
                                                    wall.ActiveSpringsB(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                Case 0
                                                    wall.ActiveSpringsB(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                    wall.PassiveSpringsB(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                Case 1
                                                    wall.PassiveSpringsB(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                            End Select
                                        Case 0
                                            wall.ActiveSpringsB(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                            wall.PassiveSpringsB(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                        Case 1
                                            Select Case Modifierd_Actives(depthIdx)
                                                Case -1
                                                    wall.PassiveSpringsB(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                Case 0
                                                    wall.ActiveSpringsB(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                    wall.PassiveSpringsB(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                                Case 1
                                                    wall.ActiveSpringsB(springIdx).c(depthIdx) = Change(changeIdx).VAL * SKASMAconst
                                            End Select
                                    End Select
                                Next
                            Next
                        Next
                    End If
                End If
            Next

            ' Starting flags come from the node's UndrainedAnalysis. A value of 1 forces the flags
            ' on, BinaryResources.GetInt(3) takes the soil's own IsUndrained, and any other value
            ' leaves them False. Only SoilType 1 springs are set here.
            For nodeIdx = 0 To nodes.Count - 1
                For springIdx = 0 To wall.NodeCount
                    If soilType1A(springIdx, nodeIdx) Then
                        ' Select Case tests Case 1 before Case BinaryResources.GetInt(3). If a
                        ' value met both, the forced True setting would win.
                        Select Case nodes(nodeIdx).UndrainedAnalysis
                            Case 1
                                UndrainedFixOnActivex(springIdx, nodeIdx) = True
                                UndrainedFixOnActivez(springIdx, nodeIdx) = True
                            Case BinaryResources.GetInt(3)
                                UndrainedFixOnActivex(springIdx, nodeIdx) = X2ORActivexSoils_List(wall.ActiveSpringsA(springIdx).SoilIndex(nodeIdx)).IsUndrained
                                ' The passive flag copies the active flag, so both sets of a
                                ' spring start in the same state.
                                UndrainedFixOnActivez(springIdx, nodeIdx) = UndrainedFixOnActivex(springIdx, nodeIdx)
                        End Select
                    End If
                    ' Side B flags come from the side B spring's own soil, independent of what
                    ' side A got.
                    If soilType1B(springIdx, nodeIdx) Then
                        Select Case nodes(nodeIdx).UndrainedAnalysis
                            Case 1
                                UndrainedFixOnActivexZ(springIdx, nodeIdx) = True
                                UndrainedFixOnActivezZ(springIdx, nodeIdx) = True
                            Case BinaryResources.GetInt(3)
                                UndrainedFixOnActivexZ(springIdx, nodeIdx) = X2ORActivexSoils_List(wall.ActiveSpringsB(springIdx).SoilIndex(nodeIdx)).IsUndrained
                                UndrainedFixOnActivezZ(springIdx, nodeIdx) = UndrainedFixOnActivexZ(springIdx, nodeIdx)
                        End Select

                    End If
                Next
            Next


            ' Pass three lets changes override the starting flags. VAR GetInt(22) clears a flag
            ' and GetInt(23) sets it. It runs after the starting setup, so a change wins over the
            ' node setting, and a later change in the list wins over an earlier one. Only springs
            ' marked in soilType1A or soilType1B are touched.
            For changeIdx = 0 To lastChange
                ' VAR is tested before applicability here, the reverse of passes one and two.
                If Change(changeIdx).VAR = BinaryResources.GetInt(22) Or Change(changeIdx).VAR = BinaryResources.GetInt(23) Then
                    If SoilChangeIsApplicableToWindex(wallIndex, Change(changeIdx)) Then
                        If Change(changeIdx).IsAppliedToLayer = False Then
                            ' PosFixOnActive_Sign1 is set from the current change before any use.
                            ' The VAR test above ensures one of these two lines runs, so no value
                            ' leaks in from an earlier change.
                            If Change(changeIdx).VAR = BinaryResources.GetInt(22) Then PosFixOnActive_Sign1 = False
                            If Change(changeIdx).VAR = BinaryResources.GetInt(23) Then PosFixOnActive_Sign1 = True

                            ' Uses the same clamped depth range as passes one and two. The flags
                            ' set here are read by the recompute loop for the same depths.
                            For depthIdx = Change(changeIdx).nACT To Math.Min(Change(changeIdx).nFIN, lastDepth)
                                ' TYPE and Modifierd_Actives pick flags the same way passes one
                                ' and two pick spring sets. The x flags stand for the active set
                                ' and the z flags for the passive set.
                                Select Case Change(changeIdx).TYPE
                                    Case -1
                                        Select Case Modifierd_Actives(depthIdx)
                                            ' TYPE -1 at -1: only the active flags change, on each
                                            ' side separately.
                                            Case -1
                                                For springIdx = 0 To wall.NodeCount
                                                    ' Here the spring is matched by its SoilIndex at
                                                    ' each depth in the range, not at a node.
                                                    If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then UndrainedFixOnActivex(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then UndrainedFixOnActivexZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                Next
                                            ' Level depth: the active and passive flags of a
                                            ' matching spring both take the new value.
                                            Case 0
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                        UndrainedFixOnActivex(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                        UndrainedFixOnActivez(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    End If
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                        UndrainedFixOnActivexZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                        UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    End If
                                                Next
                                            Case 1
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                Next
                                        End Select
                                    ' TYPE 0 sets both flags at every depth, whatever
                                    ' Modifierd_Actives holds.
                                    Case 0
                                        For springIdx = 0 To wall.NodeCount
                                            If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                UndrainedFixOnActivex(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                UndrainedFixOnActivez(springIdx, depthIdx) = PosFixOnActive_Sign1
                                            End If
                                            If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                UndrainedFixOnActivexZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                            End If
                                        Next
                                    Case 1
                                        Select Case Modifierd_Actives(depthIdx)
                                            ' TYPE 1 at -1: only the passive flags change.
                                            Case -1
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then UndrainedFixOnActivez(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                Next
                                            Case 0
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                        UndrainedFixOnActivex(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                        UndrainedFixOnActivez(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    End If
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                        UndrainedFixOnActivexZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                        UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    End If
                                                Next
                                            ' TYPE 1 at 1: only the active flags change.
                                            Case 1
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then UndrainedFixOnActivex(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then UndrainedFixOnActivexZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                Next
                                        End Select
                                End Select
                            Next
                        Else
                            ' Layer form of the same pass: each spring is matched by its layer
                            ' number d at each depth against nLayer.
                            If Change(changeIdx).VAR = BinaryResources.GetInt(22) Then PosFixOnActive_Sign1 = False
                            If Change(changeIdx).VAR = BinaryResources.GetInt(23) Then PosFixOnActive_Sign1 = True

                            ' Same depth range and side choice as the soil-index form. Only the
                            ' match test, d against nLayer, differs.
                            For depthIdx = Change(changeIdx).nACT To Math.Min(Change(changeIdx).nFIN, lastDepth)
                                Select Case Change(changeIdx).TYPE
                                    Case -1
                                        Select Case Modifierd_Actives(depthIdx)
                                            Case -1
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then UndrainedFixOnActivex(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then UndrainedFixOnActivexZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                Next
                                            Case 0
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then
                                                        UndrainedFixOnActivex(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                        UndrainedFixOnActivez(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    End If
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then
                                                        UndrainedFixOnActivexZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                        UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    End If
                                                Next
                                            Case 1
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                Next
                                        End Select
                                    ' TYPE 0 in layer form: both flags of each matching side are
                                    ' set.
                                    Case 0
                                        For springIdx = 0 To wall.NodeCount
                                            If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then
                                                UndrainedFixOnActivex(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                UndrainedFixOnActivez(springIdx, depthIdx) = PosFixOnActive_Sign1
                                            End If
                                            If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then
                                                UndrainedFixOnActivexZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                            End If
                                        Next
                                    Case 1
                                        Select Case Modifierd_Actives(depthIdx)
                                            ' TYPE 1 at -1 in layer form: passive flags only.
                                            Case -1
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then UndrainedFixOnActivez(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                Next
                                            Case 0
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then
                                                        UndrainedFixOnActivex(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                        UndrainedFixOnActivez(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    End If
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then
                                                        UndrainedFixOnActivexZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                        UndrainedFixOnActivezZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    End If
                                                Next
                                            ' TYPE 1 at 1 in layer form: active flags only.
                                            Case 1
                                                For springIdx = 0 To wall.NodeCount
                                                    If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then UndrainedFixOnActivex(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                    If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).d(depthIdx) = Change(changeIdx).nLayer Then UndrainedFixOnActivexZ(springIdx, depthIdx) = PosFixOnActive_Sign1
                                                Next
                                        End Select
                                End Select
                            Next
                        End If
                    End If
                End If
            Next
            ' Holds the undrained c computed for each spring and depth. The restore tests below
            ' compare c against this same number, so they only succeed when c was not changed
            ' since.
            Dim DistanCALc2NDLayer(wall.NodeCount, lastDepth) As Double
            ' Side B counterpart of DistanCALc2NDLayer, used for the restore test on side B.
            Dim KKK(wall.NodeCount, lastDepth) As Double

            ' Recomputes both spring sets of every spring whose soil has SoilType 1. It runs after
            ' all e and c changes and all flag changes. A set flag forces c to the undrained value
            ' and e to BinaryResources.GetDouble(8), so for these springs it overrides the first
            ' two passes. The passes for VAR GetInt(23) and GetInt(19) run after this loop so
            ' their c values are not replaced here.
            For depthIdx = 0 To lastDepth
                f12l = BinaryResources.GetDouble(9)
                f1l = BinaryResources.GetDouble(9)
                t1y = BinaryResources.GetDouble(9)
                ' Each side is recomputed only where its SoilType 1 mark is set at this depth.
                ' Unmarked springs keep what the passes wrote.
                For springIdx = 0 To wall.NodeCount
                    ' The factors are reset for every spring, so a soil code factor picked for one
                    ' spring does not carry over to a later spring that uses no code.
                    f12l = BinaryResources.GetDouble(9)
                    f1l = BinaryResources.GetDouble(9)
                    t1y = BinaryResources.GetDouble(9)
                    If soilType1A(springIdx, depthIdx) Then
                        ' Soil code factors apply only when this depth's node has SoilCode_Use and
                        ' the active spring's soil has UseInVariation. And evaluates both
                        ' operands.
                        If nodes(depthIdx).SoilCode_Use And X2ORActivexSoils_List(wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx)).UseInVariation Then
                            f12l = SoilCodeDefaults.Columns(nodes(depthIdx).SoilCode_Index).Cases(nodes(depthIdx).SoilCode_Index).F_Su
                            t1y = SoilCodeDefaults.Columns(nodes(depthIdx).SoilCode_Index).Cases(nodes(depthIdx).SoilCode_Index).F_C
                        End If
                        ' Side A undrained value is UndrainedShearStrength * SKASMAconst / f12l.
                        ' For example, 50 with SKASMAconst 1 and F_Su 1.4 gives about 35.71.
                        ' Without a soil code, f12l stays at BinaryResources.GetDouble(9).
                        DistanCALc2NDLayer(springIdx, depthIdx) = X2ORActivexSoils_List(wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx)).UndrainedShearStrength * SKASMAconst / f12l
                        If UndrainedFixOnActivex(springIdx, depthIdx) Then
                            wall.ActiveSpringsA(springIdx).c(depthIdx) = DistanCALc2NDLayer(springIdx, depthIdx)
                            wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                        ElseIf wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8) Then
                            If nodes(depthIdx).SoilCode_Use And X2ORActivexSoils_List(wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx)).UseInVariation Then
                                f1l = SoilCodeDefaults.Columns(nodes(depthIdx).SoilCode_Index).Cases(nodes(depthIdx).SoilCode_Case).F_Fr
                                ' When a soil code applies, the scaled angle is reduced through
                                ' its tangent: the tangent is divided by F_Fr and turned back into
                                ' an angle with Atan. For example, a tangent of 0.60 with F_Fr
                                ' 1.25 gives Atan(0.48).
                                f1y = Math.Atan(Math.Tan(X2ORActivexSoils_List(wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx)).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / f1l)
                            Else
                                ' Without a soil code, e is FrictionAngle in the same converted
                                ' form pass one uses.
                                f1y = X2ORActivexSoils_List(wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx)).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            End If
                            wall.ActiveSpringsA(springIdx).e(depthIdx) = f1y
                            ' c goes back to the Cohesion value only while it still equals the
                            ' undrained value computed above for this spring, so a c written by
                            ' the second pass is kept. For example, Cohesion 10 with SKASMAconst 1
                            ' and t1y 1.25 gives c = 8.
                            If wall.ActiveSpringsA(springIdx).c(depthIdx) = DistanCALc2NDLayer(springIdx, depthIdx) Then wall.ActiveSpringsA(springIdx).c(depthIdx) = X2ORActivexSoils_List(wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx)).Cohesion * SKASMAconst / t1y
                        End If
                        ' Only f1l is reset for the passive set. f12l and t1y keep the values
                        ' found for the active spring.
                        f1l = BinaryResources.GetDouble(9)
                        If UndrainedFixOnActivez(springIdx, depthIdx) Then
                            ' The passive set takes DistanCALc2NDLayer, which was computed from
                            ' the active spring's soil at this depth.
                            wall.PassiveSpringsA(springIdx).c(depthIdx) = DistanCALc2NDLayer(springIdx, depthIdx)
                            wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                        ElseIf wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8) Then
                            ' The passive rebuild reads FrictionAngle, Cohesion and UseInVariation
                            ' through the passive spring's own SoilIndex. The cohesion divisor t1y
                            ' still comes from the active-side lookup.
                            If nodes(depthIdx).SoilCode_Use And X2ORActivexSoils_List(wall.PassiveSpringsA(springIdx).SoilIndex(depthIdx)).UseInVariation Then
                                f1l = SoilCodeDefaults.Columns(nodes(depthIdx).SoilCode_Index).Cases(nodes(depthIdx).SoilCode_Case).F_Fr
                                f1y = Math.Atan(Math.Tan(X2ORActivexSoils_List(wall.PassiveSpringsA(springIdx).SoilIndex(depthIdx)).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / f1l)
                            Else
                                f1y = X2ORActivexSoils_List(wall.PassiveSpringsA(springIdx).SoilIndex(depthIdx)).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            End If
                            wall.PassiveSpringsA(springIdx).e(depthIdx) = f1y
                            ' The restore test compares the passive c with the undrained value
                            ' computed for the active spring.
                            If wall.PassiveSpringsA(springIdx).c(depthIdx) = DistanCALc2NDLayer(springIdx, depthIdx) Then wall.PassiveSpringsA(springIdx).c(depthIdx) = X2ORActivexSoils_List(wall.PassiveSpringsA(springIdx).SoilIndex(depthIdx)).Cohesion * SKASMAconst / t1y
                        End If
                    End If
                    ' Reset again before side B so factors found for side A do not reach side B.
                    f12l = BinaryResources.GetDouble(9)
                    f1l = BinaryResources.GetDouble(9)
                    t1y = BinaryResources.GetDouble(9)
                    ' Side B repeats the side A steps, with KKK in place of DistanCALc2NDLayer.
                    If soilType1B(springIdx, depthIdx) Then
                        If nodes(depthIdx).SoilCode_Use And X2ORActivexSoils_List(wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx)).UseInVariation Then
                            f12l = SoilCodeDefaults.Columns(nodes(depthIdx).SoilCode_Index).Cases(nodes(depthIdx).SoilCode_Index).F_Su
                            t1y = SoilCodeDefaults.Columns(nodes(depthIdx).SoilCode_Index).Cases(nodes(depthIdx).SoilCode_Index).F_C
                        End If
                        KKK(springIdx, depthIdx) = X2ORActivexSoils_List(wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx)).UndrainedShearStrength * SKASMAconst / f12l
                        If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                            wall.ActiveSpringsB(springIdx).c(depthIdx) = KKK(springIdx, depthIdx)
                            wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                        ElseIf wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8) Then
                            If nodes(depthIdx).SoilCode_Use And X2ORActivexSoils_List(wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx)).UseInVariation Then
                                f1l = SoilCodeDefaults.Columns(nodes(depthIdx).SoilCode_Index).Cases(nodes(depthIdx).SoilCode_Case).F_Fr
                                f1y = Math.Atan(Math.Tan(X2ORActivexSoils_List(wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx)).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / f1l)
                            Else
                                f1y = X2ORActivexSoils_List(wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx)).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            End If
                            wall.ActiveSpringsB(springIdx).e(depthIdx) = f1y
                            ' Side B restore test against KKK, as on side A.
                            If wall.ActiveSpringsB(springIdx).c(depthIdx) = KKK(springIdx, depthIdx) Then wall.ActiveSpringsB(springIdx).c(depthIdx) = X2ORActivexSoils_List(wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx)).Cohesion * SKASMAconst / t1y
                        End If
                        f1l = BinaryResources.GetDouble(9)
                        ' Passive B also uses KKK, computed from the active B spring's soil.
                        If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                            wall.PassiveSpringsB(springIdx).c(depthIdx) = KKK(springIdx, depthIdx)
                            wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                        ElseIf wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8) Then
                            If nodes(depthIdx).SoilCode_Use And X2ORActivexSoils_List(wall.PassiveSpringsB(springIdx).SoilIndex(depthIdx)).UseInVariation Then
                                f1l = SoilCodeDefaults.Columns(nodes(depthIdx).SoilCode_Index).Cases(nodes(depthIdx).SoilCode_Case).F_Fr
                                f1y = Math.Atan(Math.Tan(X2ORActivexSoils_List(wall.PassiveSpringsB(springIdx).SoilIndex(depthIdx)).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / f1l)
                            Else
                                f1y = X2ORActivexSoils_List(wall.PassiveSpringsB(springIdx).SoilIndex(depthIdx)).FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            End If
                            wall.PassiveSpringsB(springIdx).e(depthIdx) = f1y
                            If wall.PassiveSpringsB(springIdx).c(depthIdx) = KKK(springIdx, depthIdx) Then wall.PassiveSpringsB(springIdx).c(depthIdx) = X2ORActivexSoils_List(wall.PassiveSpringsB(springIdx).SoilIndex(depthIdx)).Cohesion * SKASMAconst / t1y
                        End If

                    End If
                Next
            Next

            ' Pass four handles changes whose VAR equals BinaryResources.GetInt(23). It sets c of
            ' undrained springs to VAL * SKASMAconst and e to BinaryResources.GetDouble(8). A
            ' change with this VAR therefore sets the flag in pass three and also supplies c here.
            ' Springs whose flag is False are left as the recompute made them.
            For changeIdx = 0 To lastChange
                ' Runs after the recompute, so the flags it tests already include every pass-three
                ' change.
                If Change(changeIdx).VAR = BinaryResources.GetInt(23) Then
                    If SoilChangeIsApplicableToWindex(wallIndex, Change(changeIdx)) Then
                        ' For example, VAL 40 with SKASMAconst 1 gives c = 40 for every matching
                        ' undrained spring in the range.
                        f1l = Change(changeIdx).VAL * SKASMAconst
                        For springIdx = 0 To wall.NodeCount
                            ' Searches the nodes for one where this spring matches the change on
                            ' side A or side B. A spring with no match is skipped through the
                            ' Continue For after the loop.
                            For nodeIdx = 0 To lastNode
                                If Change(changeIdx).IsAppliedToLayer = False Then
                                    ' In soil-index form, a node where neither side matches
                                    ' reaches Continue For. That advances this inner node loop, so
                                    ' the search goes on at the next node.
                                    If Change(changeIdx).Soil_Index = wall.ActiveSpringsA(springIdx).SoilIndex(nodeIdx) Then 'ensures change consistency i. e. the first change will apply
                                        GoTo SoilFound1
                                    ElseIf Change(changeIdx).Soil_Index = wall.ActiveSpringsB(springIdx).SoilIndex(nodeIdx) Then
                                        GoTo SoilFound1
                                    Else
                                        Continue For
                                    End If
                                Else
                                    ' In layer form, a node with no match falls through to Next.
                                    ' Both sides are tested at each node.
                                    If Change(changeIdx).nLayer = wall.ActiveSpringsA(springIdx).d(nodeIdx) Then GoTo SoilFound1
                                    If Change(changeIdx).nLayer = wall.ActiveSpringsB(springIdx).d(nodeIdx) Then GoTo SoilFound1
                                End If
                            Next
                            ' Reached only when no node matched. It moves on to the next springIdx
                            ' without writing anything.
                            Continue For
' GoTo leaves the node loop at the first matching node. Which node matched does not matter, since
' the depth loop below uses only springIdx and depthIdx.
SoilFound1:
                            ' Inside the range, each side is written only where its own SoilType 1
                            ' mark, soil match and flag all hold at that depth.
                            For depthIdx = Change(changeIdx).nACT To Math.Min(Change(changeIdx).nFIN, lastDepth)
                                ' At each depth the spring is tested by SoilIndex against
                                ' Soil_Index even when IsAppliedToLayer is True. The layer form
                                ' affects only the node search above.
                                Select Case Change(changeIdx).TYPE
                                    Case -1
                                        Select Case Modifierd_Actives(depthIdx)
                                            Case -1
                                                ' The e reset and the new c are applied together,
                                                ' and only where this set's flag is True.
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivex(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                            ' Level depth: each of the four flags is checked on
                                            ' its own, so a spring can take the value on its
                                            ' active set and not on its passive set.
                                            Case 0
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivex(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                    If UndrainedFixOnActivez(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                    If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                            Case 1
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivez(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                        End Select
                                    ' TYPE 0 checks all four flags at every depth in the range.
                                    Case 0
                                        If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                            If UndrainedFixOnActivex(springIdx, depthIdx) Then
                                                wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                wall.ActiveSpringsA(springIdx).c(depthIdx) = f1l
                                            End If
                                            If UndrainedFixOnActivez(springIdx, depthIdx) Then
                                                wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                wall.PassiveSpringsA(springIdx).c(depthIdx) = f1l
                                            End If
                                        End If
                                        If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                            If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                                                wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                wall.ActiveSpringsB(springIdx).c(depthIdx) = f1l
                                            End If
                                            If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                                                wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                wall.PassiveSpringsB(springIdx).c(depthIdx) = f1l
                                            End If
                                        End If
                                    Case 1
                                        Select Case Modifierd_Actives(depthIdx)
                                            Case -1
                                                ' TYPE 1 at -1: only the passive sets of flagged
                                                ' springs are written.
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivez(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                            Case 0
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivex(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                    If UndrainedFixOnActivez(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                    If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                            Case 1
                                                ' TYPE 1 at 1: only the active sets of flagged
                                                ' springs are written.
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivex(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                        End Select
                                End Select
                            Next
                        Next
                    End If
                End If
            Next
            ' Pass five is the same as pass four for changes whose VAR equals
            ' BinaryResources.GetInt(19). Because it runs last, its c overrides a GetInt(23)
            ' change on the same spring and depth.
            For changeIdx = 0 To lastChange
                ' Pass three sets no flags for VAR GetInt(19). These changes therefore reach only
                ' springs whose flags came from the node's UndrainedAnalysis or from another
                ' change.
                If Change(changeIdx).VAR = BinaryResources.GetInt(19) Then
                    If SoilChangeIsApplicableToWindex(wallIndex, Change(changeIdx)) Then
                        ' For example, VAL 25 with SKASMAconst 1 gives c = 25 for every matching
                        ' undrained spring in the range.
                        f1l = Change(changeIdx).VAL * SKASMAconst
                        For springIdx = 0 To wall.NodeCount
                            ' Same node search as pass four. Continue For again advances the node
                            ' loop.
                            For nodeIdx = 0 To lastNode
                                If Change(changeIdx).IsAppliedToLayer = False Then
                                    If Change(changeIdx).Soil_Index = wall.ActiveSpringsA(springIdx).SoilIndex(nodeIdx) Then 'ensures change consistency i. e. the first change will apply
                                        GoTo SoilFound2
                                    ElseIf Change(changeIdx).Soil_Index = wall.ActiveSpringsB(springIdx).SoilIndex(nodeIdx) Then
                                        GoTo SoilFound2
                                    Else
                                        Continue For
                                    End If
                                Else
                                    If Change(changeIdx).nLayer = wall.ActiveSpringsA(springIdx).d(nodeIdx) Then GoTo SoilFound2
                                    If Change(changeIdx).nLayer = wall.ActiveSpringsB(springIdx).d(nodeIdx) Then GoTo SoilFound2
                                End If
                            Next
                            ' Reached only when no node matched. It moves on to the next
                            ' springIdx.
                            Continue For
SoilFound2:
                            ' Same per-depth SoilIndex test and side choice as pass four, with
                            ' this change's f1l.
                            For depthIdx = Change(changeIdx).nACT To Math.Min(Change(changeIdx).nFIN, lastDepth)
                                Select Case Change(changeIdx).TYPE
                                    Case -1
                                        Select Case Modifierd_Actives(depthIdx)
                                            Case -1
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivex(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                            Case 0
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivex(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                    If UndrainedFixOnActivez(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                    If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                            Case 1
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivez(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                        End Select
                                    ' TYPE 0: every flagged set of a matching spring gets the
                                    ' value, whatever Modifierd_Actives holds.
                                    Case 0
                                        If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                            If UndrainedFixOnActivex(springIdx, depthIdx) Then
                                                wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                wall.ActiveSpringsA(springIdx).c(depthIdx) = f1l
                                            End If
                                            If UndrainedFixOnActivez(springIdx, depthIdx) Then
                                                wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                wall.PassiveSpringsA(springIdx).c(depthIdx) = f1l
                                            End If
                                        End If
                                        If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                            If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                                                wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                wall.ActiveSpringsB(springIdx).c(depthIdx) = f1l
                                            End If
                                            If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                                                wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                wall.PassiveSpringsB(springIdx).c(depthIdx) = f1l
                                            End If
                                        End If
                                    Case 1
                                        Select Case Modifierd_Actives(depthIdx)
                                            Case -1
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivez(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                            Case 0
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivex(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                    If UndrainedFixOnActivez(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                    If UndrainedFixOnActivezZ(springIdx, depthIdx) Then
                                                        wall.PassiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.PassiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                            Case 1
                                                If soilType1A(springIdx, depthIdx) And wall.ActiveSpringsA(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivex(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsA(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsA(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                                If soilType1B(springIdx, depthIdx) And wall.ActiveSpringsB(springIdx).SoilIndex(depthIdx) = Change(changeIdx).Soil_Index Then
                                                    If UndrainedFixOnActivexZ(springIdx, depthIdx) Then
                                                        wall.ActiveSpringsB(springIdx).e(depthIdx) = BinaryResources.GetDouble(8)
                                                        wall.ActiveSpringsB(springIdx).c(depthIdx) = f1l
                                                    End If
                                                End If
                                        End Select
                                End Select
                            Next
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub


End Module
