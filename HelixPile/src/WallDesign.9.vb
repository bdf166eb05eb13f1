' Splits a wall into vertical spans between its key elevations and derives per-span stiffness
' inputs for one load case. The method collects break elevations: the wall top, active supports
' attached to Wall_iStart, the excavation level where the left and right ground surfaces meet
' inside the wall, and the lowest node. It sorts them from highest to lowest and drops duplicates.
' Each span then gets a length, a limit chosen by whether it sits above the excavation level, an
' EI and an EIk ratio, all written into the caller's ByRef arrays sized to the final point count.
' A text note per entry records how each figure was obtained, and Find_iAtEL maps elevations to
' node indices of DD's results.
Partial Module WallDesign

    Public Sub WallUnbracedLengths(ByVal icase As Integer, ByRef DD As WallAnalysis.WallSolver, ByRef SS As StageListHelpers.StageSettings, ByRef jSheetPile As List(Of SoilReinforcement.Support), ByRef WallRangeUnBraced() As Double, ByRef WallRangeUnBracedMoveUp() As Double, ByRef WallRangeUnBracedMoveDW() As Double, ByRef WallRangeUnBraced_UpperLimit As Double, ByRef WallRangeUnBraced_LowerLimit As Double, ByRef Wall_iStart As Integer, ByRef WallRangeUnBraced_EL() As Double, ByRef WallRangeUnBraced_L() As Double, ByRef WallRangeUnBraced_iStart() As Integer, ByRef SheetPileElement() As String, ByRef EI() As Double, ByRef EIk() As Double, ByRef WallRangeUnBraced_Lateral() As Double, ByRef SheetPileElementNote() As String, ByRef CurrentWall As Wall, ByRef MCL As ProjectInfoHelper.ProjectInfo2)

        Dim nLEqRange() As Integer = Nothing
        Dim WallIndex() As Integer = Nothing
        Dim dist() As Double = Nothing
        Dim Depth_at As Double
        Dim j As Integer
        Dim jj As Integer
        Dim nVertices As Integer

        DD.NodeCount()

        Dim iArray As Integer = -1

        ' EI_Unbraced starts at the resource value GetDouble(8), which later tests use as the
        ' baseline that lengths and stiffness terms are compared against.
        Dim EI_Unbraced As Double = BinaryResources.GetDouble(8)

        ' Only wall types 0 to 3 without reinforcement, and type 5, get an unbraced term of width
        ' times LxUnbraced_Subgrade; for example, a width of 1.2 and 0.5 give 0.6. Other types
        ' keep the baseline.
        Select Case CurrentWall.WallType
            Case 0 To 3
                If Not CurrentWall.UseReinforcement Then
                    EI_Unbraced = CurrentWall.Width * CurrentWall.LxUnbraced_Subgrade
                End If
            Case 5
                EI_Unbraced = CurrentWall.Width * CurrentWall.LxUnbraced_Subgrade
        End Select

        Dim EI_Unbraced_String As String = Nothing
        ' The note fragment is built only when a term above the baseline was set; otherwise it
        ' stays Nothing and appends as an empty string.
        If EI_Unbraced > BinaryResources.GetDouble(8) Then
            EI_Unbraced_String = "/ Unbraced EI"
            EI_Unbraced_String = EI_Unbraced_String & " (" & CurrentWall.LxUnbraced_Subgrade & " x " & CurrentWall.LxUnbraced_Subgrade & " @ " & Math.Round(CurrentWall.Width, 3) & ") = " & Math.Round(EI_Unbraced, 5) & " " & MCL.Panel & " / "
        End If

        ' Each candidate point is appended in its own Try with an empty Catch, so a failing lookup
        ' skips just that point; the three parallel arrays are grown together before being filled.
        Try
            iArray += 1

            ReDim Preserve nLEqRange(iArray)
            ReDim Preserve WallIndex(iArray)
            ReDim Preserve dist(iArray)
            dist(iArray) = DD.RES.Top
            ' The wall top is tagged with the GetInt(175) marker and node 0.
            WallIndex(iArray) = BinaryResources.GetInt(175)

            nLEqRange(iArray) = 0

        Catch
        End Try

        Try
            For j = 0 To jSheetPile.Count - 1

                If (jSheetPile(j).IsActive(icase)) Then
                    ' Only active supports whose start or end wall index is Wall_iStart become
                    ' break points. WallIndex stores the support's list position j, and the node
                    ' comes from its elevation.
                    If (jSheetPile(j).WallIndex = Wall_iStart) Or (jSheetPile(j).WallIndexEnd = Wall_iStart) Then
                        iArray += 1

                        ReDim Preserve nLEqRange(iArray)
                        ReDim Preserve WallIndex(iArray)
                        ReDim Preserve dist(iArray)
                        nLEqRange(iArray) = Find_iAtEL(DD, jSheetPile(j).Elevation)
                        WallIndex(iArray) = j
                        dist(iArray) = jSheetPile(j).Elevation

                    End If
                End If

            Next
        Catch
        End Try

        Try

            ' The excavation level is the lower of the last left-surface vertex and the first
            ' right-surface vertex. It is added, tagged -1, only when it lies strictly between the
            ' wall top and the tip (Top - L). Depth_at keeps this value for the limit choices
            ' below even when it is not added.
            nVertices = SS.LeftSurface.GetUpperBound(0)
            Depth_at = Math.Min(SS.LeftSurface(nVertices).Y, SS.RightSurface(0).Y)

            If Depth_at < DD.RES.Top And Depth_at > (DD.RES.Top - DD.RES.L) Then

                iArray += 1

                ReDim Preserve nLEqRange(iArray)
                ReDim Preserve WallIndex(iArray)
                ReDim Preserve dist(iArray)
                dist(iArray) = Depth_at
                WallIndex(iArray) = -1
                nLEqRange(iArray) = Find_iAtEL(DD, Depth_at)
            End If

        Catch
        End Try

        Try
            iArray += 1

            ReDim Preserve nLEqRange(iArray)
            ReDim Preserve WallIndex(iArray)
            ReDim Preserve dist(iArray)
            ' The bottom point sits at the last node elevation, is tagged GetInt(176) and takes
            ' the node count as its index.
            dist(iArray) = DD.RES.EL(DD.RES.EL.GetUpperBound(0))
            WallIndex(iArray) = BinaryResources.GetInt(176)
            nLEqRange(iArray) = DD.NodeCount()
        Catch
        End Try

        Dim ix As Integer

        ' These fallbacks keep at least two points. With none, top and tip come from Top and Top -
        ' L; with one, the tip is added only if that point lies above it.
        If iArray < 1 Then
            If iArray < 0 Then
                iArray = 1
                ReDim Preserve nLEqRange(iArray)
                ReDim Preserve WallIndex(iArray)
                ReDim Preserve dist(iArray)

                iArray = 0
                dist(iArray) = DD.RES.Top
                WallIndex(iArray) = BinaryResources.GetInt(175)

                nLEqRange(iArray) = 0

                iArray = 1
                dist(iArray) = DD.RES.Top - DD.RES.L
                WallIndex(iArray) = BinaryResources.GetInt(176)
                nLEqRange(iArray) = DD.NodeCount()
            End If
            If iArray = 0 Then
                If dist(0) > DD.RES.Top - DD.RES.L Then
                    iArray = 1

                    ReDim Preserve nLEqRange(iArray)
                    ReDim Preserve WallIndex(iArray)
                    ReDim Preserve dist(iArray)

                    dist(iArray) = DD.RES.Top - DD.RES.L
                    WallIndex(iArray) = BinaryResources.GetInt(176)
                    nLEqRange(iArray) = DD.NodeCount()
                End If

            End If
        End If

        ' When the first node lies above RES.Top, an extra top-marked point at EL(0) goes to the
        ' front. The search below stops at the first top-marked entry and gives it the node found
        ' for RES.Top.
        If DD.RES.Top < DD.RES.EL(0) Then
            iArray = iArray + 1
            GeometryHelpers.Array_InsertPoint(nLEqRange, 0, 0)
            GeometryHelpers.Array_InsertPoint(WallIndex, BinaryResources.GetInt(175), 0)
            GeometryHelpers.Array_InsertPoint(dist, DD.RES.EL(0), 0)
            Dim pFindAt As Integer = Find_iAtEL(DD, DD.RES.Top)
            For j = 0 To nLEqRange.GetUpperBound(0)
                If WallIndex(j) = BinaryResources.GetInt(175) Then
                    nLEqRange(j) = pFindAt
                    Exit For
                End If
            Next
        End If

        ' An exchange sort puts the points in descending elevation, swapping all three arrays
        ' together so entries stay paired; afterwards dist(j) - dist(j + 1) is never negative.
        For j = 0 To iArray - 1
            For jj = j + 1 To iArray
                If dist(j) < dist(jj) Then
                    GeometryHelpers.SwapValues(nLEqRange(j), nLEqRange(jj))
                    GeometryHelpers.SwapValues(WallIndex(j), WallIndex(jj))
                    GeometryHelpers.SwapValues(dist(j), dist(jj))
                End If
            Next
        Next

' Equal elevations are merged by removing the entry with the smaller WallIndex, so a support
' (index 0 or more) displaces the excavation point (-1) at the same level. After each removal
' iArray is re-read and the scan restarts here, because indices have shifted. With only two points
' this step is skipped.
lz_red:
        If iArray > 1 Then
            For j = 0 To iArray - 1
                For jj = j + 1 To iArray

                    If dist(jj) = dist(j) Then
                        If WallIndex(j) < WallIndex(jj) Then
                            ix = j
                        Else
                            ix = jj
                        End If
                        Try
                            GeometryHelpers.Array_RemoveItem(nLEqRange, ix)
                        Catch : End Try

                        Try
                            GeometryHelpers.Array_RemoveItem(WallIndex, ix)

                        Catch : End Try

                        Try
                            GeometryHelpers.Array_RemoveItem(dist, ix)
                        Catch : End Try
                        iArray = dist.GetUpperBound(0)
                        GoTo lz_red

                    End If
                Next
            Next
        End If

        ' All outputs are reallocated to iArray + 1 entries, discarding whatever the caller passed
        ' in.
        ReDim WallRangeUnBraced(iArray)
        ReDim WallRangeUnBracedMoveDW(iArray)
        ReDim WallRangeUnBracedMoveUp(iArray)
        ReDim WallRangeUnBraced_L(iArray)
        ReDim WallRangeUnBraced_iStart(iArray)
        ReDim WallRangeUnBraced_EL(iArray)

        ReDim SheetPileElement(iArray)

        ReDim EI(iArray)
        ReDim EIk(iArray)
        ReDim WallRangeUnBraced_Lateral(iArray)

        ReDim SheetPileElementNote(iArray)

        ' SurcLevel is the higher of RES.Top and the first node elevation. Each point's _L is its
        ' depth below that level; for example, SurcLevel 10 and dist 6.5 give 3.5.
        Dim SurcLevel As Double = DD.RES.Top

        Try
            If DD.RES.EL(0) > SurcLevel Then SurcLevel = DD.RES.EL(0)
        Catch
        End Try

        For j = 0 To iArray
            WallRangeUnBraced_EL(j) = dist(j)
            WallRangeUnBraced_L(j) = SurcLevel - dist(j)
            WallRangeUnBraced_iStart(j) = WallIndex(j)

        Next

        ' Span j runs from point j down to point j + 1; points at 10, 6 and 2 give lengths 4 and
        ' 4, and the last entry gets the baseline. EI defaults to GetDouble(9).
        For j = 0 To iArray - 1
            WallRangeUnBraced(j) = Math.Abs(dist(j) - dist(j + 1))
            EI(j) = BinaryResources.GetDouble(9)
        Next
        WallRangeUnBraced(iArray) = BinaryResources.GetDouble(8)

        ' With two points, the lengths are replaced by a single limit, copied to both entries: the
        ' upper limit when the top point is above the excavation level, the lower one otherwise.
        ' Because length and MoveDW are then equal, EIk later comes out as 1 unless the limit
        ' equals the baseline.
        If iArray = 1 Then
            j = 0
            If dist(j) > Depth_at Then
                WallRangeUnBraced(j) = WallRangeUnBraced_UpperLimit
                WallRangeUnBracedMoveDW(j) = WallRangeUnBraced_UpperLimit
                WallRangeUnBracedMoveUp(j) = WallRangeUnBraced_UpperLimit

                SheetPileElement(j) = ""
            Else
                WallRangeUnBraced(j) = WallRangeUnBraced_LowerLimit
                WallRangeUnBracedMoveDW(j) = WallRangeUnBraced_LowerLimit
                WallRangeUnBracedMoveUp(j) = WallRangeUnBraced_LowerLimit

                SheetPileElement(j) = ""

            End If
            WallRangeUnBraced(1) = WallRangeUnBraced(0)
            WallRangeUnBracedMoveDW(1) = WallRangeUnBracedMoveDW(0)
            WallRangeUnBracedMoveUp(1) = WallRangeUnBracedMoveUp(0)
            SheetPileElement(1) = ""

        End If

        If iArray > 1 Then

            ' A span takes the upper limit only when its top is above the excavation level and its
            ' bottom is not below it. A span that crosses or lies under that level takes the lower
            ' limit.
            For j = 0 To iArray - 1
                If dist(j) > Depth_at And dist(j + 1) >= Depth_at Then
                    WallRangeUnBracedMoveDW(j) = WallRangeUnBraced_UpperLimit
                    WallRangeUnBracedMoveUp(j) = WallRangeUnBraced_UpperLimit
                Else
                    WallRangeUnBracedMoveDW(j) = WallRangeUnBraced_LowerLimit
                    WallRangeUnBracedMoveUp(j) = WallRangeUnBraced_LowerLimit
                End If

                SheetPileElement(j) = ""
            Next

            j = iArray

            SheetPileElement(j) = ""

            ' The last entry's length is the distance from the last point down to the wall tip at
            ' Top - L.
            WallRangeUnBraced(j) = dist(iArray) - (DD.RES.Top - DD.RES.L)

            If (dist(j) > Depth_at) Then
                WallRangeUnBracedMoveDW(j) = WallRangeUnBraced_UpperLimit
                WallRangeUnBracedMoveUp(j) = WallRangeUnBraced_UpperLimit
            Else
                WallRangeUnBracedMoveDW(j) = WallRangeUnBraced_LowerLimit
                WallRangeUnBracedMoveUp(j) = WallRangeUnBraced_LowerLimit
            End If

            j = 0

            ' A top-marked first point is labelled Top Soil and given GetDouble(11). If the next
            ' point is the excavation level, EI is scaled by (span + EI_Unbraced) / span; for
            ' example, span 2 and term 0.5 give 1.25 times.
            If WallIndex(j) = BinaryResources.GetInt(175) Then
                SheetPileElement(j) = "Top Soil"
                EI(j) = BinaryResources.GetDouble(11)

                Try
                    If WallIndex.GetUpperBound(0) > 0 Then

                        If WallIndex(j + 1) = -1 And WallRangeUnBraced(j) <> BinaryResources.GetDouble(8) Then
                            EI(j) = BinaryResources.GetDouble(11) * (WallRangeUnBraced(j) + EI_Unbraced) / WallRangeUnBraced(j)
                            SheetPileElementNote(j) = SheetPileElementNote(j) & EI_Unbraced_String
                            SheetPileElementNote(j) = SheetPileElementNote(j) & "EI(Elastic part)"
                            SheetPileElementNote(j) = SheetPileElementNote(j) & "= EI * (" & Math.Round(WallRangeUnBraced(j), 3) & "+" & Math.Round(EI_Unbraced, 3) & ")/" & Math.Round(WallRangeUnBraced(j), 3) & " = " & Math.Round(EI(j), 3) & " / "

                        Else
                            SheetPileElementNote(j) = SheetPileElementNote(j) & "/ EI = " & vbNewLine
                        End If
                    End If
                Catch
                    SheetPileElementNote(j) = SheetPileElementNote(j) & "/ EI = " & vbNewLine
                End Try

            End If

            Dim TowserSpacing As Double
            ' Spans starting at or below the excavation level get EI = lower limit / spacing, for
            ' example 10 / 2 = 5, and a spacing equal to the baseline gives GetDouble(249) instead
            ' of dividing. Spans above that level that start at a non-negative index and end on
            ' the excavation point get the (span + EI_Unbraced) / span factor, without the
            ' GetDouble(11) multiplier.
            For j = 0 To iArray - 1
                If dist(j) <= Depth_at Then
                    Try

                        TowserSpacing = dist(j) - dist(j + 1)
                        If TowserSpacing <> BinaryResources.GetDouble(8) Then
                            EI(j) = WallRangeUnBraced_LowerLimit / TowserSpacing
                            SheetPileElementNote(j) = SheetPileElementNote(j) & "EI(Towser) = " & Math.Round(WallRangeUnBraced_LowerLimit, 3) & " / " & Math.Round((TowserSpacing), 3) & " = " & EI(j) & " / "
                        Else
                            EI(j) = BinaryResources.GetDouble(249)
                            SheetPileElementNote(j) = SheetPileElementNote(j) & "/ EI = " & Math.Round(EI(j), 3) & " / "
                        End If

                    Catch
                    End Try
                ElseIf (WallIndex(j) >= 0 And WallIndex(j + 1) = -1) AndAlso (WallRangeUnBraced(j) <> BinaryResources.GetDouble(8) And EI_Unbraced > BinaryResources.GetDouble(8)) Then
                    EI(j) = (WallRangeUnBraced(j) + EI_Unbraced) / WallRangeUnBraced(j)
                    SheetPileElementNote(j) = SheetPileElementNote(j) & EI_Unbraced_String
                    SheetPileElementNote(j) = SheetPileElementNote(j) & "EI(Elastic part)"
                    SheetPileElementNote(j) = SheetPileElementNote(j) & "= (" & Math.Round(WallRangeUnBraced(j), 3) & "+" & Math.Round(EI_Unbraced, 3) & ")/" & Math.Round(WallRangeUnBraced(j), 3) & " = " & Math.Round(EI(j), 3) & " / "
                End If

            Next
            j = iArray
            ' The final point has no span below it, so its EI is GetDouble(249).
            EI(iArray) = BinaryResources.GetDouble(249)
            SheetPileElementNote(j) = SheetPileElementNote(j) & "/ EI = " & Math.Round(EI(j), 3) & " / "

        End If


        ' Each entry's note starts with Q when it took the lower limit and F otherwise. EIk =
        ' MoveDW / length, for example 100 / 4 = 25, and is copied to WallRangeUnBraced_Lateral; a
        ' length equal to the baseline gives GetDouble(249) instead. Any failure leaves that
        ' entry's EIk at its reallocated default.
        For j = 0 To iArray
            Try
                If WallRangeUnBracedMoveDW(j) = WallRangeUnBraced_LowerLimit Then
                    SheetPileElementNote(j) = SheetPileElementNote(j) & "EIk = Q"
                Else
                    SheetPileElementNote(j) = SheetPileElementNote(j) & "EIk = F"
                End If

                SheetPileElementNote(j) = SheetPileElementNote(j) & " / L, Q = " & Math.Round(WallRangeUnBracedMoveDW(j), 3)

                If WallRangeUnBraced(j) <> BinaryResources.GetDouble(8) Then
                    EIk(j) = WallRangeUnBracedMoveDW(j) / WallRangeUnBraced(j)
                    WallRangeUnBraced_Lateral(j) = EIk(j)

                    SheetPileElementNote(j) = SheetPileElementNote(j) & " / EIk = " & Math.Round(WallRangeUnBracedMoveDW(j), 3) & " / " & Math.Round(WallRangeUnBraced(j), 3) & " = " & Math.Round(EIk(j), 3) & " / "
                Else
                    EIk(j) = BinaryResources.GetDouble(249)
                    WallRangeUnBraced_Lateral(j) = EIk(j)
                    SheetPileElementNote(j) = SheetPileElementNote(j) & "/ (> Fixed Reaction) = " & Math.Round(EIk(j), 3) & " / "
                End If
                SheetPileElementNote(j) = SheetPileElementNote(j) & vbNewLine
            Catch ex As Exception
            End Try

        Next

    End Sub

End Module
