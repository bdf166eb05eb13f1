Partial Module SummaryTableBuilder


    ''' <summary>
    ''' Fills a table of per-stage summary results for one design section and one wall. Column i
    ''' holds stage i: row 0 is its name, and each later row holds one checked quantity, stored as
    ''' text. The array parameter is ByRef because the method replaces it with a new array; the
    ''' other ByRef arguments are only read here. Rows are placed by a running counter, so adding or
    ''' removing a row moves every row after it, and any reader of the table must change to match.
    ''' </summary>
    Public Sub CreateSummaryTableAllDesignSectionsExtendedViewOneDS(ByRef MySoil As DesignSection, ByRef MySoilArray(,) As String, ByRef IsMainWall As Boolean, ByRef CurrentWallIndex As Integer, ByRef ME_GV As CountryLookup.ProjectModel)
        ' nPHs is used as the last column index, not as a column count: the ReDim and the loop
        ' both run up to it inclusive.
        Dim nPHs = MySoil.GetNumberOfStages
        ' ReDim without Preserve discards any earlier table and gives 81 rows (0 to 80). Cells the
        ' method never writes stay Nothing. The row count just fits the inactive-wall layout,
        ' whose last row is 80.
        ReDim MySoilArray(80, 0 + nPHs)
        ' Jsa is the index of every inner loop, and in the pile blocks it briefly holds the wall
        ' index. Each loop re-initialises it, so no value carries from one block to the next.
        Dim Jsa As Integer
        Dim USEZcut As Boolean
        ' i serves as the column, the stage index and the index into every per-stage result array
        ' read below, so each of those arrays needs at least nPHs + 1 entries.
        For i = 0 To nPHs
            MySoilArray(0, i) = MySoil.Walls(0).Stages.Item(i).Name
            ' When the section has no results, the Else branch at the end fills the whole column
            ' with "Nay".
            If MySoil.IsCalculated = True Then
                ' MomentMax is a scratch value reused for displacements, moments, shears, ratios
                ' and forces. It is reset before each quantity; without a reset, one row's maximum
                ' would leak into the next row.
                Dim MomentMax As Double = 0
                Dim ForceMax As Double = 0
                Dim nDS As Integer = 1
                Dim StringMinFS As String
                Dim LevelXC As Double
                Try
                    StringMinFS = "Nay"
                    ' Row 1 is a yes/no flag. With springs enabled, the spring flag overrides the
                    ' stage's own flag, so a stage calculated without its spring analysis shows
                    ' "Nay". If any access throws before the write, the empty Catch leaves row 1
                    ' as Nothing.
                    If MySoil.Walls(0).Stages.Item(i).IsCalculated = True Then StringMinFS = "Yea" Else StringMinFS = "Nay"
                    If MySoil.UseSprings = True Then
                        If MySoil.Walls(0).Stages.Item(i).SpringIsCalculated = True Then StringMinFS = "Yea" Else StringMinFS = "Nay"
                    End If
                    ' nDS is 1 here, and every later row is reached by advancing this same
                    ' counter.
                    MySoilArray(nDS, i) = StringMinFS
                Catch ex As Exception
                End Try
                ' Activity is tested on wall 0 whatever CurrentWallIndex is. An inactive base wall
                ' fills rows 3 to 70 with "Nay" and sets the counter to 70. The trailing rows
                ' written after this If (from the cl row on) then land in rows 71 to 80 instead of
                ' 25 to 34, and row 2 stays Nothing.
                If MySoil.BaseWallIsActive(0, i) = False Then
                    nDS = 3
                    Do
                        MySoilArray(nDS, i) = "Nay"
                        nDS += 1
                    Loop While nDS <= 70
                    nDS = 70
                Else
                    ' Active layout: row 2 is displacement; 3 is dy; 4 to 7 are moment and shear;
                    ' 8 to 12 are structural checks; 13 to 17 are support and pile checks; 18 is
                    ' basal FS; 19 to 21 are conventional checks; 22 to 24 are spring checks.
                    nDS += 1
                    Dim MomentMax2 As Double = 0
                    For Jsa = 0 To MySoil.Walls(CurrentWallIndex).Settings.DisplacementDx.GetUpperBound(0)
                        ' Keeps the entry with the largest magnitude but stores it with its sign.
                        ' For entries 0.01, -0.05 and 0.03 the row shows -0.05. The strict > keeps
                        ' the first of two equal magnitudes.
                        If Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.DisplacementDx(Jsa, i)) > Math.Abs(MomentMax2) Then MomentMax2 = MySoil.Walls(CurrentWallIndex).Settings.DisplacementDx(Jsa, i)
                    Next
                    MomentMax2 = Math.Round(MomentMax2, 3)
                    ' Assigning a Double to a String cell converts it using the current culture's
                    ' number format. The same implicit conversion happens for every numeric row
                    ' below.
                    MySoilArray(nDS, i) = MomentMax2
                    nDS += 1
                    StringMinFS = "Nay"
                    Dim surfacePressureMax As Double = 0.0F
                    ' dy is read only when both stage flags hold, and Math.Max against the zero
                    ' start discards negative values. So dy = -0.2, or dy = 0.0004 (which rounds
                    ' to 0), both leave "Nay", while dy = 0.1234 shows 0.123.
                    If MySoil.Walls(CurrentWallIndex).Stages.Item(i).df And MySoil.Walls(CurrentWallIndex).Stages.Item(i).HasSettlementResult Then
                        surfacePressureMax = Math.Max(surfacePressureMax, MySoil.Walls(CurrentWallIndex).Stages.Item(i).dy)
                    End If
                    surfacePressureMax = Math.Round(surfacePressureMax, 3)
                    If surfacePressureMax <> 0.0F Then
                        StringMinFS = surfacePressureMax
                    End If
                    MySoilArray(nDS, i) = StringMinFS
                    nDS += 1
                    ' Row 4 is the larger absolute value of cw and cx, divided by the wall
                    ' spacing. For example, cw = 120, cx = -150 and spacing 2.5 give 60. A spacing
                    ' of zero gives Infinity or NaN under Double division rather than an
                    ' exception.
                    MomentMax = Math.Max(Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.cw(i)), Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.cx(i))) / MySoil.Walls(CurrentWallIndex).MyWall.WallSpacing
                    ForceMax = 0
                    If IsMainWall = True Then
                        ' Only the main wall consults BeamDrawing. The row then takes the larger
                        ' of its own result and the absolute ForceMax present after the call. Row
                        ' 5 uses the same code 1 and differs only in the last Boolean argument.
                        BeamDrawing.WallElement_ReturnCriticalValues(ForceMax, MomentMax, 1, i, MySoil.Anchors, CurrentWallIndex, False, True, False, False, False, ME_GV)
                        MomentMax = Math.Max(MomentMax, Math.Abs(ForceMax))
                    End If
                    MomentMax = Math.Round(MomentMax, 3)
                    MySoilArray(nDS, i) = MomentMax
                    nDS += 1
                    ' Row 5 repeats row 4 without the spacing division, so with the numbers above
                    ' it starts at 150 before the critical-value comparison.
                    MomentMax = Math.Max(Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.cw(i)), Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.cx(i)))
                    ForceMax = 0.0F
                    If IsMainWall = True Then
                        BeamDrawing.WallElement_ReturnCriticalValues(ForceMax, MomentMax, 1, i, MySoil.Anchors, CurrentWallIndex, False, True, False, False, True, ME_GV)
                        MomentMax = Math.Max(MomentMax, Math.Abs(ForceMax))
                    End If
                    MomentMax = Math.Round(MomentMax, 3)
                    MySoilArray(nDS, i) = MomentMax
                    nDS += 1
                    'Τέμνουσα
                    ForceMax = 0
                    ' Rows 6 and 7 mirror rows 4 and 5, using cy and cz with code 3.
                    MomentMax = Math.Max(Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.cy(i)), Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.cz(i))) / MySoil.Walls(CurrentWallIndex).MyWall.WallSpacing
                    If IsMainWall = True Then
                        BeamDrawing.WallElement_ReturnCriticalValues(ForceMax, MomentMax, 3, i, MySoil.Anchors, CurrentWallIndex, False, True, False, False, False, ME_GV)
                        MomentMax = Math.Max(MomentMax, Math.Abs(ForceMax))
                    End If
                    MomentMax = Math.Round(MomentMax, 3)
                    MySoilArray(nDS, i) = MomentMax
                    nDS += 1
                    ForceMax = 0.0F
                    MomentMax = Math.Max(Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.cy(i)), Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.cz(i)))
                    If IsMainWall = True Then
                        BeamDrawing.WallElement_ReturnCriticalValues(ForceMax, MomentMax, 3, i, MySoil.Anchors, CurrentWallIndex, False, True, False, False, True, ME_GV)
                        MomentMax = Math.Max(MomentMax, Math.Abs(ForceMax))
                    End If
                    MomentMax = Math.Round(MomentMax, 3)
                    MySoilArray(nDS, i) = MomentMax
                    nDS += 1
                    MomentMax = 0.0F
                    'MAX Stress Check
                    If MySoil.DoNotPerformStructuralDesign = False Then
                        For Jsa = 0 To MySoil.Walls(CurrentWallIndex).Settings.RES.StressCheck.GetUpperBound(0)
                            ' Unlike the displacement row, this is a signed maximum that starts
                            ' from zero, so all-negative entries give 0.
                            If MySoil.Walls(CurrentWallIndex).Settings.RES.StressCheck(Jsa, i) > MomentMax Then MomentMax = MySoil.Walls(CurrentWallIndex).Settings.RES.StressCheck(Jsa, i)
                        Next
                        ' No Math.Max with ForceMax follows this call. The row holds MomentMax as
                        ' it stands afterwards, rounded to two places.
                        If IsMainWall = True Then BeamDrawing.WallElement_ReturnCriticalValues(ForceMax, MomentMax, 76, i, MySoil.Anchors, CurrentWallIndex, False, True, False, False, True, ME_GV)
                        MomentMax = Math.Round(MomentMax, 2)
                        MySoilArray(nDS, i) = MomentMax
                        nDS += 1
                        MomentMax = 0.0F
                        ' Only nodes above the current wall's toe (Top - L) and at or below wall
                        ' 0's top take part. Each node's moment is divided by the capacity of
                        ' matching sign, and the row keeps the largest ratio. For example, moment
                        ' -80 over negative capacity -200 gives 0.4.
                        Dim LevelH As Double = (MySoil.Walls(CurrentWallIndex).MyWall.Top - MySoil.Walls(CurrentWallIndex).MyWall.L)
                        For Jsa = 0 To MySoil.Walls(CurrentWallIndex).Settings.RES.Moment.GetUpperBound(0)
                            If (MySoil.Walls(CurrentWallIndex).Settings.RES.EL(Jsa) <= MySoil.Walls(0).MyWall.Top) And (MySoil.Walls(CurrentWallIndex).Settings.RES.EL(Jsa) > LevelH) Then
                                Try
                                    If MySoil.Walls(CurrentWallIndex).Settings.RES.Moment(Jsa, i) <= 0.0F Then
                                        ForceMax = Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.Moment(Jsa, i) / MySoil.Walls(CurrentWallIndex).Settings.RES.CapacityNegative(Jsa, i))
                                    Else
                                        ForceMax = Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.Moment(Jsa, i) / MySoil.Walls(CurrentWallIndex).Settings.RES.CapacityPositive(Jsa, i))
                                    End If
                                Catch ex As Exception
                                    ' Any failure while forming a ratio counts as Double.MaxValue,
                                    ' which then dominates the row's maximum.
                                    ForceMax = Double.MaxValue
                                End Try
                                MomentMax = Math.Max(MomentMax, ForceMax)
                            End If
                        Next
                        If IsMainWall = True Then BeamDrawing.WallElement_ReturnCriticalValues(ForceMax, MomentMax, 43, i, MySoil.Anchors, CurrentWallIndex, False, True, False, False, True, ME_GV)
                        ' This ratio row is stored without rounding, unlike the rows around it.
                        MySoilArray(nDS, i) = MomentMax
                        MomentMax = 0.0F
                        nDS += 1
                        'Max Stress Check V
                        MomentMax = 0
                        For Jsa = 0 To MySoil.Walls(CurrentWallIndex).Settings.RES.StressCheckV.GetUpperBound(0)
                            If MySoil.Walls(CurrentWallIndex).Settings.RES.StressCheckV(Jsa, i) > MomentMax Then MomentMax = MySoil.Walls(CurrentWallIndex).Settings.RES.StressCheckV(Jsa, i)
                        Next
                        If IsMainWall = True Then BeamDrawing.WallElement_ReturnCriticalValues(ForceMax, MomentMax, 77, i, MySoil.Anchors, CurrentWallIndex, False, True, False, False, True, ME_GV)
                        MomentMax = Math.Round(MomentMax, 2)
                        MySoilArray(nDS, i) = MomentMax
                        nDS += 1
                        MomentMax = 0.0F
                        ' Rows 11 and 12 read RES.o and RES.q only when RES.l is set. Otherwise
                        ' they start from 0, and since 0 passes the >= 0 test, they show 0 rather
                        ' than "Nay". Only a negative rounded value gives "Nay".
                        If MySoil.Walls(CurrentWallIndex).Settings.RES.l = True Then
                            MomentMax = MySoil.Walls(CurrentWallIndex).Settings.RES.o(i)
                        End If
                        If IsMainWall = True Then BeamDrawing.WallElement_ReturnCriticalValues(ForceMax, MomentMax, 54, i, MySoil.Anchors, CurrentWallIndex, False, True, False, False, True, ME_GV)
                        MomentMax = Math.Round(MomentMax, 2)
                        StringMinFS = "Nay"
                        If MomentMax >= 0.0F Then
                            StringMinFS = MomentMax
                        End If
                        MySoilArray(nDS, i) = StringMinFS
                        nDS += 1
                        MomentMax = 0.0F
                        If MySoil.Walls(CurrentWallIndex).Settings.RES.l = True Then
                            MomentMax = MySoil.Walls(CurrentWallIndex).Settings.RES.q(i)
                        End If
                        If IsMainWall = True Then BeamDrawing.WallElement_ReturnCriticalValues(ForceMax, MomentMax, 263, i, MySoil.Anchors, CurrentWallIndex, False, True, False, False, True, ME_GV)
                        MomentMax = Math.Round(MomentMax, 2)
                        StringMinFS = "Nay"
                        If MomentMax >= 0.0F Then
                            StringMinFS = MomentMax
                        End If
                        MySoilArray(nDS, i) = StringMinFS
                    Else
                        MySoilArray(nDS, i) = "Nay"
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                    End If
                    MomentMax = 0.0F
                    ' Both structural branches end on row 12, so this increment always moves to
                    ' row 13.
                    nDS += 1
                    ' CountAnchor starts at -1 and counts supports attached at either end to the
                    ' current wall. An empty support list throws on purpose, so the Catch writes
                    ' "Error". A non-empty list with no attached support gives the "Not Calculated
                    ' (" text followed by the wall index. Otherwise row 13 is the largest absolute
                    ' axial force per unit spacing; for example, 300 over spacing 2 gives 150.
                    Dim CountAnchor = -1
                    Try
                        If MySoil.Supports2.Count - 1 < 0 Then Throw New Exception()
                        For Jsa = 0 To MySoil.Supports2.Count - 1
                            If MySoil.Supports2(Jsa).WallIndex = CurrentWallIndex Or MySoil.Supports2(Jsa).WallIndexEnd = CurrentWallIndex Then
                                CountAnchor += 1
                                MomentMax = Math.Max(MomentMax, Math.Abs(MySoil.Supports2(Jsa).AxialForces(i) / MySoil.Supports2(Jsa).Spacing))
                            End If
                        Next
                        If CountAnchor >= 0 Then
                            MySoilArray(nDS, i) = Math.Round(MomentMax, 3)
                        Else
                            MySoilArray(nDS, i) = "Not Calculated (" & CurrentWallIndex
                        End If
                    Catch ex As Exception
                        MySoilArray(nDS, i) = "Error"
                    End Try
                    MomentMax = 0.0F
                    CountAnchor = -1
                    nDS += 1
                    Try
                        If MySoil.Supports2.Count - 1 < 0 Then Throw New Exception()
                        For Jsa = 0 To MySoil.Supports2.Count - 1
                            If MySoil.Supports2(Jsa).WallIndex = CurrentWallIndex Or MySoil.Supports2(Jsa).WallIndexEnd = CurrentWallIndex Then
                                CountAnchor += 1
                                ' Row 14 is the same scan and the same fallbacks, without the
                                ' division by spacing.
                                MomentMax = Math.Max(MomentMax, Math.Abs(MySoil.Supports2(Jsa).AxialForces(i)))
                            End If
                        Next
                        If CountAnchor >= 0 Then MySoilArray(nDS, i) = Math.Round(MomentMax, 3) Else MySoilArray(nDS, i) = "Not Calculated (" & CurrentWallIndex
                    Catch ex As Exception
                        MySoilArray(nDS, i) = "Error"
                    End Try
                    Dim MaxAnchorStressCheck As Double = 0.0
                    nDS += 1
                    CountAnchor = -1
                    Try
                        If MySoil.Supports2.Count - 1 < 0 Then Throw New Exception()
                        For Jsa = 0 To MySoil.Supports2.Count - 1
                            If MySoil.Supports2(Jsa).WallIndex = CurrentWallIndex Or MySoil.Supports2(Jsa).WallIndexEnd = CurrentWallIndex Then
                                ' Row 15 takes the largest StressCheck among attached supports
                                ' whose Type is 2 or less, or exactly 17. The maximum starts at 0,
                                ' so the "Nay" branch is reached only if a NaN enters Math.Max,
                                ' which then returns NaN.
                                If MySoil.Supports2(Jsa).Type <= 2 Or MySoil.Supports2(Jsa).Type = 17 Then
                                    MaxAnchorStressCheck = Math.Max(MaxAnchorStressCheck, MySoil.Supports2(Jsa).StressCheck(i))
                                End If
                            End If
                        Next
                        If MaxAnchorStressCheck >= 0.0F Then MySoilArray(nDS, i) = Math.Round(MaxAnchorStressCheck, 2) Else MySoilArray(nDS, i) = "Nay"
                    Catch ex As Exception
                        MySoilArray(nDS, i) = "Error"
                    End Try
                    'Stress Check Piles Vertical
                    Try
                        Dim pil As Double = 0.0F
                        ' Rewrites row 15 as the larger of the support maximum above and the
                        ' wall's pile check. The pile check counts only when UseRT_Wall is set for
                        ' the current wall and its TieRods have GeneralType 3 with footing piles.
                        ' pil starts at 0, so the row is normally rewritten: with no supports and
                        ' no piles, an earlier "Error" becomes 0. A failure here is swallowed and
                        ' leaves the support result in place.
                        Jsa = CurrentWallIndex
                        If MySoil.UseRT_Wall(Jsa) = True Then
                            If MySoil.Walls(Jsa).TieRods.GeneralType = 3 And MySoil.Walls(Jsa).TieRods.FootingPiles.Count > 0 Then
                                pil = Math.Max(pil, MySoil.Walls(Jsa).TieRods.ReturnMaxPileCheck)
                            End If
                        End If
                        If pil >= 0.0F Then
                            MaxAnchorStressCheck = Math.Max(MaxAnchorStressCheck, pil)
                            If MaxAnchorStressCheck >= 0.0F Then
                                MySoilArray(nDS, i) = Math.Round(MaxAnchorStressCheck, 2)
                            Else
                                MySoilArray(nDS, i) = "Nay"
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    'Stress Check Piles Pshear
                    MaxAnchorStressCheck = 0.0F
                    ' The maximum is reset just above, so row 16 does not inherit row 15's value.
                    ' Row 16 takes UtilizationStr of the same support types.
                    nDS += 1
                    Try
                        If MySoil.Supports2.Count - 1 < 0 Then Throw New Exception()
                        For Jsa = 0 To MySoil.Supports2.Count - 1
                            If MySoil.Supports2(Jsa).WallIndex = CurrentWallIndex Or MySoil.Supports2(Jsa).WallIndexEnd = CurrentWallIndex Then
                                If MySoil.Supports2(Jsa).Type <= 2 Or MySoil.Supports2(Jsa).Type = 17 Then
                                    MaxAnchorStressCheck = Math.Max(MaxAnchorStressCheck, MySoil.Supports2(Jsa).UtilizationStr(i))
                                End If
                            End If
                        Next
                        If MaxAnchorStressCheck >= 0.0F Then MySoilArray(nDS, i) = Math.Round(MaxAnchorStressCheck, 2) Else MySoilArray(nDS, i) = "Nay"
                    Catch ex As Exception
                        MySoilArray(nDS, i) = "Error"
                    End Try
                    'Stress Check Piles Pshear
                    Try
                        Dim pil As Double = 0.0F
                        Jsa = CurrentWallIndex
                        ' Same merge as for row 15, using ReturnMaxPileCheckSTR to rewrite row 16.
                        If MySoil.UseRT_Wall(Jsa) = True Then
                            If MySoil.Walls(Jsa).TieRods.GeneralType = 3 And MySoil.Walls(Jsa).TieRods.FootingPiles.Count > 0 Then
                                pil = Math.Max(pil, MySoil.Walls(Jsa).TieRods.ReturnMaxPileCheckSTR)
                            End If
                        End If
                        If pil >= 0.0F Then
                            MaxAnchorStressCheck = Math.Max(MaxAnchorStressCheck, pil)
                            If MaxAnchorStressCheck >= 0.0F Then
                                MySoilArray(nDS, i) = Math.Round(MaxAnchorStressCheck, 2)
                            Else
                                MySoilArray(nDS, i) = "Nay"
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    'Stress Check Piles Geo
                    MaxAnchorStressCheck = 0.0F
                    ' Row 17 uses StressCheck of Type 0 supports only, and is then merged with
                    ' ReturnMaxPileCheckGEO below.
                    nDS += 1
                    Try
                        If MySoil.Supports2.Count - 1 < 0 Then Throw New Exception()
                        For Jsa = 0 To MySoil.Supports2.Count - 1
                            If MySoil.Supports2(Jsa).WallIndex = CurrentWallIndex Or MySoil.Supports2(Jsa).WallIndexEnd = CurrentWallIndex Then
                                If MySoil.Supports2(Jsa).Type = 0 Then
                                    MaxAnchorStressCheck = Math.Max(MaxAnchorStressCheck, MySoil.Supports2(Jsa).StressCheck(i))
                                End If
                            End If
                        Next
                        If MaxAnchorStressCheck >= 0.0F Then MySoilArray(nDS, i) = Math.Round(MaxAnchorStressCheck, 2) Else MySoilArray(nDS, i) = "Nay"
                    Catch ex As Exception
                        MySoilArray(nDS, i) = "Error"
                    End Try
                    'Stress Check Piles Geo
                    Try
                        Dim pil As Double = 0.0F
                        Jsa = CurrentWallIndex
                        If MySoil.UseRT_Wall(Jsa) = True Then
                            If MySoil.Walls(Jsa).TieRods.GeneralType = 3 And MySoil.Walls(Jsa).TieRods.FootingPiles.Count > 0 Then
                                pil = Math.Max(pil, MySoil.Walls(Jsa).TieRods.ReturnMaxPileCheckGEO)
                            End If
                        End If
                        If pil >= 0.0F Then
                            MaxAnchorStressCheck = Math.Max(MaxAnchorStressCheck, pil)
                            If MaxAnchorStressCheck >= 0.0F Then
                                MySoilArray(nDS, i) = Math.Round(MaxAnchorStressCheck, 2)
                            Else
                                MySoilArray(nDS, i) = "Nay"
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' The minimum-value rows share one pattern. Each starts at
                        ' Double.MaxValue, takes Math.Min with each non-NaN candidate, and prints
                        ' "Nay" if the starting value survives. The counter is incremented and the
                        ' cell preset before any access that can throw, so the Catch writes to the
                        ' new row instead of overwriting the previous one.
                        LevelXC = Double.MaxValue
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                        ' Row 18 requires both Calculate_BasalFS and the stage's cx flag.
                        If MySoil.Walls(CurrentWallIndex).Stages.Item(i).Calculate_BasalFS = True And MySoil.Walls(CurrentWallIndex).Stages.Item(i).cx = True Then
                            If Double.IsNaN(MySoil.Walls(CurrentWallIndex).Stages.Item(i).FS_BasalStability) = False Then LevelXC = Math.Min(LevelXC, MySoil.Walls(CurrentWallIndex).Stages.Item(i).FS_BasalStability)
                        End If
                        If LevelXC <> Double.MaxValue Then
                            MySoilArray(nDS, i) = Math.Round(LevelXC, 2)
                        End If

                    Catch ex As Exception
                        MySoilArray(nDS, i) = "Nay"
                    End Try
                    ' Rows 19 to 21 exist in both branches, so later rows keep their place whether
                    ' or not conventional analysis is used. Each of bq, bn and bt is gated by its
                    ' own Use_FS flag.
                    If MySoil.UseConventional = True Then

                        'Minimum bq
                        Try
                            LevelXC = Double.MaxValue
                            nDS += 1
                            MySoilArray(nDS, i) = "Nay"
                            If MySoil.Walls(CurrentWallIndex).Stages.Item(i).Use_FS_PAS = True Then
                                If Double.IsNaN(MySoil.Walls(CurrentWallIndex).Stages.Item(i).bq) = False Then LevelXC = Math.Min(LevelXC, MySoil.Walls(CurrentWallIndex).Stages.Item(i).bq)
                            End If
                            If LevelXC <> Double.MaxValue Then
                                MySoilArray(nDS, i) = Math.Round(LevelXC, 2)
                            End If

                        Catch ex As Exception
                            MySoilArray(nDS, i) = "Nay"
                        End Try
                        'Minimum bn
                        Try
                            LevelXC = Double.MaxValue
                            nDS += 1
                            MySoilArray(nDS, i) = "Nay"
                            If MySoil.Walls(CurrentWallIndex).Stages.Item(i).Use_FS_ROT = True Then
                                If Double.IsNaN(MySoil.Walls(CurrentWallIndex).Stages.Item(i).bn) = False Then LevelXC = Math.Min(LevelXC, MySoil.Walls(CurrentWallIndex).Stages.Item(i).bn)
                            End If
                            If LevelXC <> Double.MaxValue Then
                                MySoilArray(nDS, i) = Math.Round(LevelXC, 2)
                            End If
                        Catch ex As Exception
                            MySoilArray(nDS, i) = "Nay"
                        End Try
                        'Minimum bt
                        Try
                            LevelXC = Double.MaxValue
                            nDS += 1
                            MySoilArray(nDS, i) = "Nay"
                            If MySoil.Walls(CurrentWallIndex).Stages.Item(i).Use_FS_Embed = True Then
                                If Double.IsNaN(MySoil.Walls(CurrentWallIndex).Stages.Item(i).bt) = False Then LevelXC = Math.Min(LevelXC, MySoil.Walls(CurrentWallIndex).Stages.Item(i).bt)
                            End If
                            If LevelXC <> Double.MaxValue Then
                                MySoilArray(nDS, i) = Math.Round(LevelXC, 2)
                            End If
                        Catch ex As Exception
                            MySoilArray(nDS, i) = "Nay"
                        End Try
                    Else
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                    End If
                    'Minimum Zcut
                    If MySoil.UseSprings = True Then
                        ' Row 22 starts from the wall's toe level, Top - L. When wall 0's spring
                        ' result uses Zcut, the row is raised to Zcut: with Top 0, L 12 and Zcut
                        ' -8 it shows -8. In this block the spring flags are read from wall 0's
                        ' stages.
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                        If CurrentWallIndex = 0 Then
                            LevelXC = MySoil.Walls(0).MyWall.Top - MySoil.Walls(0).MyWall.L
                            USEZcut = False
                            If MySoil.Walls(0).Stages.Item(i).SpringIsCalculated = True Then
                                If MySoil.Walls(0).Stages.Item(i).Use_Zcut = True Then
                                    LevelXC = Math.Max(LevelXC, MySoil.Walls(0).Stages.Item(i).Zcut)
                                    USEZcut = True
                                End If
                            End If
                        End If
                        If CurrentWallIndex = 1 Then
                            LevelXC = MySoil.Walls(1).MyWall.Top - MySoil.Walls(1).MyWall.L
                            USEZcut = False
                            If MySoil.Walls(0).Stages.Item(i).SpringIsCalculated = True Then
                                If MySoil.Walls(0).Stages.Item(i).Use_Zcut = True Then
                                    LevelXC = Math.Max(LevelXC, MySoil.Walls(0).Stages.Item(i).Zcut)
                                End If
                            End If
                        End If
                        If USEZcut = True Then
                            MySoilArray(nDS, i) = Math.Round(LevelXC, 2)
                        End If
                        'Minimum bu
                        LevelXC = Double.MaxValue
                        ' Rows 23 and 24 take bu and bz from the current wall, gated on wall 0's
                        ' spring flag; wall 1 also needs UseRightWall.
                        Try
                            nDS += 1
                            MySoilArray(nDS, i) = "Nay"
                            If MySoil.Walls(0).Stages.Item(i).SpringIsCalculated Then
                                If CurrentWallIndex = 0 Then
                                    If Double.IsNaN(MySoil.Walls(0).Stages.Item(i).bu) = False Then LevelXC = Math.Min(LevelXC, MySoil.Walls(0).Stages.Item(i).bu)
                                End If
                                If CurrentWallIndex = 1 Then
                                    If MySoil.UseRightWall = True Then
                                        If Double.IsNaN(MySoil.Walls(1).Stages.Item(i).bu) = False Then LevelXC = Math.Min(LevelXC, MySoil.Walls(1).Stages.Item(i).bu)
                                    End If
                                End If
                            End If
                            If LevelXC <> Double.MaxValue Then
                                MySoilArray(nDS, i) = Math.Round(LevelXC, 2)
                            End If
                        Catch ex As Exception
                            MySoilArray(nDS, i) = "Nay"
                        End Try
                        'Minimum bz
                        LevelXC = Double.MaxValue
                        Try
                            nDS += 1
                            MySoilArray(nDS, i) = "Nay"
                            If MySoil.Walls(0).Stages.Item(i).SpringIsCalculated Then
                                If CurrentWallIndex = 0 Then
                                    If Double.IsNaN(MySoil.Walls(0).Stages.Item(i).bz) = False Then LevelXC = Math.Min(LevelXC, MySoil.Walls(0).Stages.Item(i).bz)
                                End If
                                If CurrentWallIndex = 1 Then
                                    If MySoil.UseRightWall = True Then
                                        If Double.IsNaN(MySoil.Walls(1).Stages.Item(i).bz) = False Then LevelXC = Math.Min(LevelXC, MySoil.Walls(1).Stages.Item(i).bz)
                                    End If
                                End If
                            End If
                            If LevelXC <> Double.MaxValue Then
                                MySoilArray(nDS, i) = Math.Round(LevelXC, 2)
                            End If
                            ' The zero test compares the unrounded minimum, so only an exact 0
                            ' reads "Not Calculated"; bz = 0.004 still shows 0.
                            If LevelXC = 0.0F Then
                                MySoilArray(nDS, i) = "Not Calculated"
                            End If
                        Catch ex As Exception
                            MySoilArray(nDS, i) = "Nay"
                        End Try
                    Else
                        ' Three "Nay" cells keep rows 22 to 24 reserved when springs are off, so
                        ' the rows after them do not shift.
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                        nDS += 1
                        MySoilArray(nDS, i) = "Nay"
                    End If
                End If
                ' From here the rows are written for active and inactive base walls alike,
                ' starting at row 25 or at row 71.
                Try
                    LevelXC = Double.MaxValue
                    nDS += 1
                    MySoilArray(nDS, i) = "Nay"
                    If MySoil.Walls(CurrentWallIndex).Stages.Item(i).cn = True Then
                        ' The cl row needs the current wall's cn flag and a non-NaN cl; otherwise
                        ' it stays "Nay".
                        If Double.IsNaN(MySoil.Walls(CurrentWallIndex).Stages.Item(i).cl) = False Then LevelXC = Math.Min(LevelXC, MySoil.Walls(0).Stages.Item(i).cl)
                    End If
                    If LevelXC <> Double.MaxValue Then
                        MySoilArray(nDS, i) = Math.Round(LevelXC, 2)
                    End If
                Catch ex As Exception
                    MySoilArray(nDS, i) = "Nay"
                End Try
                Try
                    nDS += 1
                    ' A zero or negative fl shows "Nay", so this row never displays 0.
                    If MySoil.Walls(0).Stages.Item(i).fl > 0.0F Then
                        MySoilArray(nDS, i) = Math.Round(MySoil.Walls(0).Stages.Item(i).fl, 2)
                    Else
                        MySoilArray(nDS, i) = "Nay"
                    End If
                Catch ex As Exception
                    MySoilArray(nDS, i) = "Nay"
                End Try
                Try
                    nDS += 1
                    If MySoil.Walls(0).Stages.Item(i).co = True Then
                        ' The Offset of the stage's WallSpacing is shown when co is set; any
                        ' failure falls back to "Not Calculated".
                        MySoilArray(nDS, i) = Math.Round(MySoil.Walls(0).Stages.Item(i).WallSpacing.Offset, 2)
                    Else
                        MySoilArray(nDS, i) = "Not Calculated"
                    End If
                Catch ex As Exception
                    MySoilArray(nDS, i) = "Not Calculated"
                End Try
                Try
                    nDS += 1
                    If MySoil.Walls(0).Stages.Item(i).jh = True Then
                        ' Math.Round to 0 places uses the default midpoint-to-even rule, so a
                        ' je.nru of 2.5 shows 2 and 3.5 shows 4.
                        MySoilArray(nDS, i) = Math.Round(MySoil.Walls(0).Stages.Item(i).je.nru, 0)
                    Else
                        MySoilArray(nDS, i) = "Not Calculated"
                    End If
                Catch ex As Exception
                    MySoilArray(nDS, i) = "Not Calculated"
                End Try
                ' These three rows are filled only for ShapeType 3 with springs; otherwise all
                ' three read "Not Calculated".
                If MySoil.ShapeType = 3 And MySoil.UseSprings = True Then
                    nDS += 1
                    MySoilArray(nDS, i) = "Not Calculated"
                    If MySoil.Walls(0).Stages.Item(i).SpringIsCalculated = True Then
                        MySoilArray(nDS, i) = Math.Round(MySoil.Walls(0).Stages.Item(i).fs, 2)
                    End If
                    ' Of u and v, the one with the larger magnitude is written with GeneralInfo.ai
                    ' decimals. Its paired value follows with three more decimals: wHoop pairs
                    ' with u and z with v, and equal magnitudes take the v pair. With ai = 2, u =
                    ' 0.0123 and v = -0.0456, the rows hold -0.05 and z rounded to five places.
                    If Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.u(i)) > Math.Abs(MySoil.Walls(CurrentWallIndex).Settings.RES.v(i)) Then
                        nDS += 1
                        MySoilArray(nDS, i) = Math.Round(MySoil.Walls(CurrentWallIndex).Settings.RES.u(i), ME_GV.GeneralInfo.ai)
                        nDS += 1
                        MySoilArray(nDS, i) = Math.Round(MySoil.Walls(CurrentWallIndex).Settings.RES.wHoop(i), ME_GV.GeneralInfo.ai + 3)
                    Else
                        nDS += 1
                        MySoilArray(nDS, i) = Math.Round(MySoil.Walls(CurrentWallIndex).Settings.RES.v(i), ME_GV.GeneralInfo.ai)
                        nDS += 1
                        MySoilArray(nDS, i) = Math.Round(MySoil.Walls(CurrentWallIndex).Settings.RES.z(i), ME_GV.GeneralInfo.ai + 3)
                    End If
                Else
                    nDS += 1
                    MySoilArray(nDS, i) = "Not Calculated"
                    nDS += 1
                    MySoilArray(nDS, i) = "Not Calculated"
                    nDS += 1
                    MySoilArray(nDS, i) = "Not Calculated"
                End If
                'Ολ. Κυκ. Ολίσθηση
                nDS += 1
                ' Negative results from the section's critical circular and wedge searches are
                ' shown as "Nay".
                Dim minFScirc As Double = MySoil.ReturnCriticalDS_FScircular(i, CurrentWallIndex)
                If minFScirc >= 0.0F Then MySoilArray(nDS, i) = Math.Round(minFScirc, 2) Else MySoilArray(nDS, i) = "Nay"
                nDS += 1
                Dim minFSwed As Double = MySoil.ReturnCriticalDS_FStipWedge(i, CurrentWallIndex)
                If minFSwed >= 0.0F Then MySoilArray(nDS, i) = Math.Round(minFSwed, 2) Else MySoilArray(nDS, i) = "Nay"
                nDS += 1
                MySoilArray(nDS, i) = "Nay"
                ' The last row reads the section-level Stages list, not a wall's. It shows cc only
                ' when UseFE is on, ip is 3 and e is set.
                If MySoil.UseFE = True Then
                    If MySoil.Stages(i).ip = 3 Then
                        If MySoil.Stages(i).e = True Then MySoilArray(nDS, i) = Math.Round(MySoil.Stages(i).cc, 2)
                    End If
                End If
            Else
                ' GetUpperBound(0) is 80, so every row of the column becomes "Nay", including the
                ' stage name in row 0.
                For Jsa = 0 To MySoilArray.GetUpperBound(0)
                    MySoilArray(Jsa, i) = "Nay"
                Next
            End If
        Next
    End Sub
End Module
