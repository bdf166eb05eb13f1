Partial Module BuildingModel

    Partial Public Class Building

        ''' <summary>
        ''' Creates rectangular shape building
        ''' </summary>
        ''' <param name="HasExteriorBeams"></param>
        ''' <param name="HasInteriorBeams"></param>
        ''' <param name="AddEdgeBeamStage"></param>
        ''' <param name="AddInnerBeamStage"></param>
        ''' <param name="NumDesStages"></param>
        ''' <param name="UnitSystBase"></param>
        Public Sub Create_RectBuilding(ByVal HasExteriorBeams As Boolean, ByVal HasInteriorBeams As Boolean,
                              ByVal AddEdgeBeamStage As Boolean, ByVal AddInnerBeamStage As Boolean,
                               ByRef NumDesStages As Integer, ByRef UnitSystBase As ProjectInfoHelper.ProjectInfo2)

            Dim I, J, L, M, K, MM As Integer, HFloor As Double
            Dim NumXCols, NumYCols As Integer, NumTotFootings As Integer
            Dim EdgeBeamStages, InnerBeamStages As Integer
            Dim Xc1, Yc1, Zf As Double
            Dim FLSupZ() As Double, FLTh() As Double, FLLL() As Double, FLDL() As Double
            Dim FLHeightB As Double, ZStart As Double, ZBot As Double, FTHTemp As Double
            NumXCols = nXcol - 1
            NumYCols = nYcol - 1
            ' This value is provisional. It is overwritten further down with the last beam index
            ' of one level.
            NumTotFootings = (NumXCols) * (NumYCols)
            ' Zf is the footing base: grade minus basement depth minus footing thickness. ZBot is
            ' the lowest slab level, raised by the base slab thickness and capped at grade.
            Zf = GradeEL - BasementHeight - FootT
            ZBot = GradeEL - BasementHeight + FloorTBase
            ZBot = System.Math.Min(ZBot, GradeEL)
            ZStart = GradeEL
            ' The span from ZBot up to grade is shared equally among the basement storeys. For
            ' example, GradeEL = 0, BasementHeight = 3 and FloorTBase = 0.2 give ZBot = −2.8, and
            ' two basements then give FLHeightB = 1.4.
            If nBasement > 0 Then
                FLHeightB = (ZStart - ZBot) / nBasement '* BASEMENT HEIGHT
            Else
                ' With no basement, the footing sits below grade by its own thickness plus the
                ' base slab thickness.
                Zf = ZStart - FootT - (FloorTBase)
            End If
            ' HFloor stays 0 when there are no floors above grade.
            If nFloors > 0 Then HFloor = Height / nFloors
            ' Marks the building active in every design stage from 0 to NumDesStages.
            ReDim Preserve IsActive(NumDesStages)
            For L = 0 To NumDesStages
                IsActive(L) = 1
            Next L
            ' Creates one footing per column line intersection. X positions run from X0 in the
            ' negative X direction, and Y positions run from Y0 in the positive Y direction. For
            ' example, Xwidth = 12 with NumXCols = 3 gives Xc1 = 4 and centres at X0, X0 − 4, X0 −
            ' 8 and X0 − 12.
            ReDim Foot(NumXCols, NumYCols)
            Xc1 = Xwidth / NumXCols
            Yc1 = Ywidth / NumYCols
            M = -1
            For I = 0 To NumXCols
                For J = 0 To NumYCols
                    ' Each footing is created with stage arrays for stages 0 to NumDesStages,
                    ' placed at base elevation Zf, named from its grid indices, and marked active
                    ' in every stage.
                    Foot(I, J) = New FootingModule.Footing(True)
                    Foot(I, J).RedimStages(NumDesStages, True)
                    Foot(I, J).IsSurface = False
                    Foot(I, J).Shape = 0     '*DEFAULT
                    Foot(I, J).Name = "F" & I & "," & J
                    Foot(I, J).CenterX = X0 - Xc1 * I
                    Foot(I, J).CenterY = Y0 + Yc1 * J
                    Foot(I, J).BaseWidthX = FootingWidthX
                    Foot(I, J).BaseWidthY = FootBy
                    Foot(I, J).Thickness = FootT
                    ' The footing depths are the widths divided by a BinaryResources value. Depth2
                    ' and Eccentricity2 are also set from BinaryResources.
                    Foot(I, J).DepthX = FootingWidthX / BinaryResources.GetDouble(85)
                    Foot(I, J).DepthY = FootBy / BinaryResources.GetDouble(85)
                    Foot(I, J).Depth2 = BinaryResources.GetDouble(9)
                    Foot(I, J).Eccentricity2 = BinaryResources.GetDouble(11)
                    Foot(I, J).BaseElevation = Zf
                    For K = 0 To NumDesStages
                        Foot(I, J).IsActive(K) = 1
                    Next K
                Next J
            Next I
            ' Column storeys are numbered from 0 at the lowest basement up to nFloors + nBasement
            ' − 1 at the top. The basements take storeys 0 to nBasement − 1.
            ReDim Columns(NumXCols, NumYCols, nFloors + nBasement - 1)
            'Create columns with top and bottom
            M = -1
            ' Basement columns stack up from ZBot in FLHeightB steps. With the example above,
            ' storey 0 runs from −2.8 to −1.4 and storey 1 from −1.4 to 0.
            If nBasement > 0 Then
                For K = 0 To nBasement - 1
                    For I = 0 To NumXCols
                        For J = 0 To NumYCols
                            M = M + 1
                            Columns(I, J, K) = New Column
                            Columns(I, J, K).Redim_ForStages(NumDesStages)
                            ' Every column takes the shared ColumnSection and ColDENS. Basement
                            ' columns are named with a "BC" prefix and above-grade ones with "FC",
                            ' followed by their grid and storey indices.
                            Columns(I, J, K).SEC = ColumnSection
                            Columns(I, J, K).Name = "BC  " & I & "," & J & "," & K
                            Columns(I, J, K).BottomX = X0 - I * Xc1
                            Columns(I, J, K).BottomY = Y0 + J * Yc1
                            Columns(I, J, K).BottomZ = ZBot + K * FLHeightB
                            Columns(I, J, K).TopX = X0 - I * Xc1
                            Columns(I, J, K).TopY = Y0 + J * Yc1
                            Columns(I, J, K).TopZ = ZBot + (K + 1) * FLHeightB
                            Columns(I, J, K).Material.g = ColDENS
                        Next J
                    Next I
                Next K
            End If
            ' Above-grade columns start at grade and rise in HFloor steps, where K − nBasement is
            ' the storey above grade. For example, nBasement = 2 and HFloor = 3 make storey K = 2
            ' run from 0 to 3.
            If nFloors > 0 Then
                For K = nBasement To nFloors + nBasement - 1
                    For I = 0 To NumXCols
                        For J = 0 To NumYCols
                            M = M + 1
                            Columns(I, J, K) = New Column
                            Columns(I, J, K).Redim_ForStages(NumDesStages)
                            Columns(I, J, K).SEC = ColumnSection
                            Columns(I, J, K).Name = "FC  " & I & "," & J & "," & K
                            Columns(I, J, K).BottomX = X0 - I * Xc1
                            Columns(I, J, K).BottomY = Y0 + J * Yc1
                            Columns(I, J, K).BottomZ = ZStart + (K - nBasement) * HFloor
                            Columns(I, J, K).TopX = X0 - I * Xc1
                            Columns(I, J, K).TopY = Y0 + J * Yc1
                            Columns(I, J, K).TopZ = ZStart + (K + 1 - nBasement) * HFloor
                            Columns(I, J, K).Material.g = ColDENS
                        Next J
                    Next I
                Next K
            End If
            ' Exits early only when the product of the three upper bounds is negative. For
            ' example, plan bounds 3 and 3 with no storeys give 3 × 3 × (−1) = −9. A product of
            ' zero does not stop here.
            If Columns.GetUpperBound(0) * Columns.GetUpperBound(1) * Columns.GetUpperBound(2) < 0 Then Exit Sub
            'FINISH ASSIGNING PARAMETERS FOR COLUMN
            M = -1
            ' Bottom-storey columns point down to K = −1 and rest on footings in all stages. They
            ' point up to storey 1 only when a second storey exists.
            For I = 0 To NumXCols
                For J = 0 To NumYCols
                    Columns(I, J, 0).Bot_ColIndexI = I
                    Columns(I, J, 0).Bot_ColIndexJ = J
                    Columns(I, J, 0).Bot_ColIndexK = -1
                    Columns(I, J, 0).Top_ColIndexI = I
                    Columns(I, J, 0).Top_ColIndexJ = J
                    If nFloors + nBasement > 1 Then
                        Columns(I, J, 0).Top_ColIndexK = 1
                    Else
                        Columns(I, J, 0).Top_ColIndexK = -1
                    End If
                    For L = 0 To NumDesStages
                        Columns(I, J, 0).IsSupportedOnFooting(L) = 1
                        If nFloors > 0 Or nBasement > 0 Then
                            Columns(I, J, 0).IsSupportingCol(L) = 1
                        Else
                            Columns(I, J, 0).IsSupportingCol(L) = 0
                        End If
                        ' A failure while setting IsSupportedOnCol is reported in a message box,
                        ' and the loop carries on with the next stage.
                        Try
                            Columns(I, J, 0).IsSupportedOnCol(L) = 0
                        Catch ex As Exception
                            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ": Basement")
                        End Try
                        Columns(I, J, 0).IsActive(L) = 1
                    Next L
                Next J
            Next I
            ' The higher storeys form a chain: each column points down to K − 1 and up to K + 1.
            ' The top storey points up to −1 and is marked as supporting no column.
            If nFloors + nBasement > 1 Then
                For K = 1 To nFloors + nBasement - 1
                    For I = 0 To NumXCols
                        For J = 0 To NumYCols
                            M = M + 1
                            Columns(I, J, K).Top_ColIndexI = I
                            Columns(I, J, K).Bot_ColIndexI = I
                            Columns(I, J, K).Top_ColIndexJ = J
                            Columns(I, J, K).Bot_ColIndexJ = J
                            If K < nFloors + nBasement - 1 Then
                                Columns(I, J, K).Top_ColIndexK = K + 1
                            Else
                                Columns(I, J, K).Top_ColIndexK = -1
                            End If
                            Columns(I, J, K).Bot_ColIndexK = K - 1
                            For L = 0 To NumDesStages
                                Columns(I, J, K).IsSupportedOnFooting(L) = 0
                                Columns(I, J, K).IsSupportedOnCol(L) = 1
                                Columns(I, J, K).IsSupportingCol(L) = 1
                                If K = nBasement + nFloors - 1 Then Columns(I, J, K).IsSupportingCol(L) = 0
                                Columns(I, J, K).IsActive(L) = 1
                            Next L
                        Next J
                    Next I
                Next K
            End If
            '***CREATE FLOORS
            L = nFloors + nBasement
            I = NumXCols - 1
            J = NumYCols
            M = (NumXCols) * (NumYCols) * L - 1
            ' Creates one floor panel per bay per level. Levels run from 0 to nFloors + nBasement,
            ' one more than the number of column storeys, so the roof has its own slab.
            ReDim Floors(NumXCols - 1, NumYCols - 1, L)
            ' These hold the slab elevation, thickness, live load and dead load for each level.
            ReDim FLSupZ(nFloors + nBasement)
            ReDim FLTh(nFloors + nBasement)
            ReDim FLLL(nFloors + nBasement)
            ReDim FLDL(nFloors + nBasement)
            ' The basement levels climb from ZBot in FLHeightB steps, and the above-grade levels
            ' continue the same index from grade in HFloor steps. Example: nBasement = 2, nFloors
            ' = 3 and HFloor = 3 give levels 0 and 1 in the basement and levels 2 to 5 at
            ' elevations 0, 3, 6 and 9.
            If nBasement > 0 Then
                FLSupZ(0) = ZBot
                M = -1
                If nBasement > 0 Then
                    For L = 0 To nBasement - 1
                        M = M + 1
                        FLSupZ(L) = FLSupZ(0) + L * FLHeightB
                        FLTh(L) = FloorTB
                        FLLL(M) = BasementLiveLoad
                        FLDL(M) = BasementDeadLoad
                    Next L
                End If
                If nFloors >= 0 Then
                    For L = 0 To nFloors
                        M = M + 1
                        FLSupZ(M) = ZStart + (L * HFloor)
                        FLTh(M) = FloorT
                        FLLL(M) = LiveLoad
                        FLDL(M) = DeadLoad
                    Next L
                End If
                ' The lowest level takes the base slab thickness whether or not a basement exists.
                FLTh(0) = FloorTBase
            Else
                ' Without a basement, the loop writes level 0 at grade, replacing the ZBot value
                ' set just before it.
                FLSupZ(0) = ZBot
                M = -1
                If nFloors >= 0 Then
                    For L = 0 To nFloors
                        M = M + 1
                        FLSupZ(M) = ZStart + (L * HFloor)
                        FLTh(M) = FloorT
                        FLLL(M) = LiveLoad
                        FLDL(M) = DeadLoad
                    Next L
                End If
                FLTh(0) = FloorTBase
            End If
            FTHTemp = FloorTBase
            M = -1
            For L = 0 To nFloors + nBasement
                For I = 0 To NumXCols - 1
                    For J = 0 To NumYCols - 1
                        ' The corners go round each bay. Corner 0 is at (X0 − I·Xc1, Y0 + J·Yc1),
                        ' corner 1 is one bay further in −X, corner 2 is diagonally opposite, and
                        ' corner 3 is one bay further in +Y. The edge from corner k to the next
                        ' corner is slot k in HasBeam, BeamIndex, WallIndex and HasWall. Example:
                        ' X0 = Y0 = 0, Xc1 = 4, Yc1 = 5, I = 1 and J = 0 give X = −4, −8, −8, −4
                        ' and Y = 0, 0, 5, 5.
                        Floors(I, J, L) = New Floor
                        Floors(I, J, L).Redim_ForStages(NumDesStages, 3)
                        ' XCoords, YCoords and the three support index arrays are sized to four
                        ' corners before they are filled.
                        ReDim Preserve Floors(I, J, L).XCoords(3), Floors(I, J, L).YCoords(3)
                        ReDim Preserve Floors(I, J, L).Sup_ColIndexI(3), Floors(I, J, L).Sup_ColIndexJ(3), Floors(I, J, L).Sup_ColIndexK(3)
                        Floors(I, J, L).name = "SL" & L & "-" & I & "," & J
                        Floors(I, J, L).XCoords(0) = X0 - I * Xc1
                        Floors(I, J, L).XCoords(1) = X0 - (I + 1) * Xc1
                        Floors(I, J, L).XCoords(2) = Floors(I, J, L).XCoords(1)
                        Floors(I, J, L).XCoords(3) = Floors(I, J, L).XCoords(0)
                        Floors(I, J, L).YCoords(0) = Y0 + J * Yc1
                        Floors(I, J, L).YCoords(1) = Floors(I, J, L).YCoords(0)
                        Floors(I, J, L).YCoords(2) = Y0 + (J + 1) * Yc1
                        Floors(I, J, L).YCoords(3) = Floors(I, J, L).YCoords(2)
                        ' Each panel's Elevation and Height are its level's slab elevation and
                        ' thickness. The beams and walls below later measure from Elevation −
                        ' Height.
                        Floors(I, J, L).Elevation = FLSupZ(L)
                        Floors(I, J, L).Height = FLTh(L)
                        For K = 0 To NumDesStages
                            Floors(I, J, L).IsActive(K) = 1
                            Floors(I, J, L).LiveLoads(K) = FLLL(L)
                            Floors(I, J, L).DeadLoads(K) = FLDL(L)
                        Next K
                    Next J
                Next I
            Next L
            '***FINISH WITH ASSIGNING ADDITIONAL LAYERS TO FLOORS
            M = -1
            For L = 0 To nBasement + nFloors
                For I = 0 To NumXCols - 1
                    For J = 0 To NumYCols - 1
                        M = M + 1
                        Dim HasFootingUnder As Boolean
                        If L = 0 Then HasFootingUnder = 1 Else HasFootingUnder = 0
                        ReDim Preserve Floors(I, J, L).IsSupportedOnFooting(3), Floors(I, J, L).Sup_ColIndexI(3), Floors(I, J, L).Sup_ColIndexJ(3), Floors(I, J, L).Sup_ColIndexK(3)
                        Floors(I, J, L).IsSupportedOnFooting(0) = HasFootingUnder
                        Floors(I, J, L).IsSupportedOnFooting(1) = HasFootingUnder
                        Floors(I, J, L).IsSupportedOnFooting(2) = HasFootingUnder
                        Floors(I, J, L).IsSupportedOnFooting(3) = HasFootingUnder
                        Floors(I, J, L).Sup_ColIndexI(0) = I
                        Floors(I, J, L).Sup_ColIndexI(1) = I + 1
                        Floors(I, J, L).Sup_ColIndexI(2) = I + 1
                        Floors(I, J, L).Sup_ColIndexI(3) = I
                        Floors(I, J, L).Sup_ColIndexJ(0) = J
                        Floors(I, J, L).Sup_ColIndexJ(1) = J
                        Floors(I, J, L).Sup_ColIndexJ(2) = J + 1
                        Floors(I, J, L).Sup_ColIndexJ(3) = J + 1
                        Floors(I, J, L).Sup_ColIndexK(0) = L - 1
                        Floors(I, J, L).Sup_ColIndexK(1) = L - 1
                        Floors(I, J, L).Sup_ColIndexK(2) = L - 1
                        Floors(I, J, L).Sup_ColIndexK(3) = L - 1
                        ' Level_N counts levels relative to grade. With nBasement = 2, level 0 is
                        ' −2 and level 2 is 0.
                        Floors(I, J, L).Level_N = (0 - nBasement) + L
                        For K = 0 To NumDesStages
                            Floors(I, J, L).IsSupportedOnCol(0, K) = HasFootingUnder
                            Floors(I, J, L).IsSupportedOnCol(1, K) = HasFootingUnder
                            Floors(I, J, L).IsSupportedOnCol(2, K) = HasFootingUnder
                            Floors(I, J, L).IsSupportedOnCol(3, K) = HasFootingUnder

                            Floors(I, J, L).IsSupportedOnWall(0, K) = HasFootingUnder
                            Floors(I, J, L).IsSupportedOnWall(1, K) = HasFootingUnder
                            Floors(I, J, L).IsSupportedOnWall(2, K) = HasFootingUnder
                            Floors(I, J, L).IsSupportedOnWall(3, K) = HasFootingUnder
                        Next K
                    Next J
                Next I
            Next L
            ' Counts the beams in one level: NumXCols·(NumYCols + 1) along X plus (NumXCols +
            ' 1)·NumYCols along Y, ending at the last index. For a 3 × 3 bay grid that is 12 + 12
            ' = 24 beams, so NumTotFootings = 23.
            M = -1
            For I = 0 To NumXCols - 1
                For J = 0 To NumYCols
                    M = M + 1
                Next J
            Next I
            For I = 0 To NumXCols
                For J = 0 To NumYCols - 1
                    M = M + 1
                Next J
            Next I
            NumTotFootings = M
            ' The second Redim_ForStages argument is one higher for inner beams than for edge
            ' beams. Below, inner beams fill support slots 0 and 1, and edge beams fill slot 0
            ' only. Each flag adds one more to its own count.
            If AddEdgeBeamStage Then EdgeBeamStages = 1
            If AddInnerBeamStage Then InnerBeamStages = 1
            Dim Wbx, Wby As Double
            ' These are provisional end setbacks for the grade beams, derived from the footing
            ' widths and a BinaryResources divisor.
            Wbx = FootingWidthX / BinaryResources.GetDouble(11)
            Wby = FootBy / BinaryResources.GetDouble(11)
            If HasInteriorBeams Then
                ReDim Preserve Beams(NumTotFootings)
                Try
                    M = -1
                    For I = 0 To NumXCols - 1
                        For J = 0 To NumYCols
                            M = M + 1
                            If J = 0 Or J = NumYCols Then
                                Beams(M) = New Beam2
                                Beams(M).Redim_ForStages(NumDesStages, 0 + EdgeBeamStages)
                            Else
                                Beams(M) = New Beam2
                                Beams(M).Redim_ForStages(NumDesStages, 1 + InnerBeamStages)
                            End If
                            If J < NumYCols Then
                                Beams(M).StartX = Floors(I, J, 0).XCoords(0) - Wbx
                                Beams(M).EndX = Floors(I, J, 0).XCoords(1) + Wbx
                                Beams(M).StartY = Floors(I, J, 0).YCoords(0)
                                Beams(M).EndY = Floors(I, J, 0).YCoords(1)
                                ' The beam sits at the underside of the level 0 slab and is
                                ' horizontal.
                                Beams(M).StartZ = Floors(I, J, 0).Elevation - Floors(I, J, 0).Height
                            Else
                                Beams(M).StartX = Floors(I, NumYCols - 1, 0).XCoords(3) - Wbx
                                Beams(M).EndX = Floors(I, NumYCols - 1, 0).XCoords(2) + Wbx
                                Beams(M).StartY = Floors(I, NumYCols - 1, 0).YCoords(3)
                                Beams(M).EndY = Floors(I, NumYCols - 1, 0).YCoords(2)
                                Beams(M).StartZ = Floors(I, NumYCols - 1, 0).Elevation - Floors(I, NumYCols - 1, 0).Height
                            End If
                            Beams(M).EndZ = Beams(M).StartZ
                            'ASSIGN SECTION MECHANICAL PROPERITES FROM TEMPLATE SECTION
                            Beams(M).SEC = GradeBeam
                            ' The grade beam density comes from BinaryResources according to the
                            ' unit system. Values other than 1 and 2 leave it untouched.
                            Select Case UnitSystBase.UnitSystem
                                Case 1
                                    Beams(M).Material.g = BinaryResources.GetDouble(286)
                                Case 2
                                    Beams(M).Material.g = BinaryResources.GetDouble(288)
                            End Select
                            ' Grade beams rest on footings. Their ends are the column lines (I, J)
                            ' and (I + 1, J), with K = −1.
                            Beams(M).IsSupportedOnFooting = 1
                            Beams(M).Sup_ColIndex1I = I
                            Beams(M).Sup_ColIndex1J = J
                            Beams(M).Sup_ColIndex1K = -1
                            Beams(M).Sup_ColIndex2I = I + 1
                            Beams(M).Sup_ColIndex2J = J
                            Beams(M).Sup_ColIndex2K = -1
                            ' Links the beam to the panels it carries. For each stage,
                            ' SupportFlagsI/J/K name the panel and SupIndex names the edge slot.
                            ' The panel records HasBeam for that slot and stage and stores the
                            ' beam's index in BeamIndex, which the wall code uses to find the beam
                            ' above a wall. Edge line J = 0 carries panel (I, 0) on slot 0, edge
                            ' line J = NumYCols carries panel (I, J − 1) on slot 2, and inner
                            ' lines carry two panels.
                            If J = 0 Then
                                For K = 0 To NumDesStages
                                    Beams(M).SupType(0) = 0
                                    Beams(M).SupportFlagsI(0, K) = I 'FL BECAUSE IT ESTABLISHES WHAT IT'S RECIEVING LOADS FROM
                                    Beams(M).SupportFlagsJ(0, K) = J
                                    Beams(M).SupportFlagsK(0, K) = 0
                                    Beams(M).SupIndex(0, K) = 0
                                    MM = 0
                                    ' MM selects the support slot being registered. The same two
                                    ' lines appear in every branch and differ only in that slot.
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).HasBeam(Beams(M).SupIndex(MM, K), K) = 1
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).BeamIndex(Beams(M).SupIndex(MM, K)) = M
                                Next K
                            ElseIf J = NumYCols Then
                                For K = 0 To NumDesStages
                                    Beams(M).SupType(0) = 0
                                    Beams(M).SupportFlagsI(0, K) = I
                                    Beams(M).SupportFlagsJ(0, K) = J - 1
                                    Beams(M).SupportFlagsK(0, K) = 0
                                    Beams(M).SupIndex(0, K) = 2
                                    MM = 0
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).HasBeam(Beams(M).SupIndex(MM, K), K) = 1
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).BeamIndex(Beams(M).SupIndex(MM, K)) = M
                                Next K
                            Else
                                For K = 0 To NumDesStages
                                    Beams(M).SupType(0) = 0
                                    Beams(M).SupportFlagsI(0, K) = I
                                    Beams(M).SupportFlagsJ(0, K) = J - 1
                                    Beams(M).SupportFlagsK(0, K) = 0
                                    Beams(M).SupIndex(0, K) = 2
                                    MM = 0
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).HasBeam(Beams(M).SupIndex(MM, K), K) = 1
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).BeamIndex(Beams(M).SupIndex(MM, K)) = M
                                    Beams(M).SupType(1) = 0
                                    Beams(M).SupportFlagsI(1, K) = I
                                    Beams(M).SupportFlagsJ(1, K) = J
                                    Beams(M).SupportFlagsK(1, K) = 0
                                    Beams(M).SupIndex(1, K) = 1
                                    MM = 1
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).HasBeam(Beams(M).SupIndex(MM, K), K) = 1
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).BeamIndex(Beams(M).SupIndex(MM, K)) = M
                                Next K
                            End If
                        Next J
                    Next I
                    ' Y-direction grade beams follow the same pattern. X stays on the grid line,
                    ' and the Y ends are pulled inward by Wby because Y increases as J grows. Line
                    ' I = 0 carries panel (0, J) on slot 3, line I = NumXCols carries panel (I −
                    ' 1, J) on slot 1, and inner lines carry panel (I − 1, J) on slot 1 and panel
                    ' (I, J) on slot 3.
                    For I = 0 To NumXCols
                        For J = 0 To NumYCols - 1
                            M = M + 1
                            If I = 0 Or I = NumXCols Then
                                Beams(M) = New Beam2
                                Beams(M).Redim_ForStages(NumDesStages, 0 + EdgeBeamStages)
                            Else
                                Beams(M) = New Beam2
                                Beams(M).Redim_ForStages(NumDesStages, 1 + InnerBeamStages)
                            End If
                            If I < NumXCols Then
                                Beams(M).StartX = Floors(I, J, 0).XCoords(0)
                                Beams(M).EndX = Floors(I, J, 0).XCoords(3)
                                Beams(M).StartY = Floors(I, J, 0).YCoords(0) + Wby
                                Beams(M).EndY = Floors(I, J, 0).YCoords(3) - Wby
                                Beams(M).StartZ = Floors(I, J, 0).Elevation - Floors(I, J, 0).Height
                            Else
                                Beams(M).StartX = Floors(NumXCols - 1, J, 0).XCoords(1)
                                Beams(M).EndX = Floors(NumXCols - 1, J, 0).XCoords(2)
                                Beams(M).StartY = Floors(NumXCols - 1, J, 0).YCoords(1) + Wby
                                Beams(M).EndY = Floors(NumXCols - 1, J, 0).YCoords(2) - Wby
                                Beams(M).StartZ = Floors(NumXCols - 1, J, 0).Elevation - Floors(NumXCols - 1, J, 0).Height
                            End If
                            Beams(M).EndZ = Beams(M).StartZ
                            'ASSIGN SECTION MECHANICAL PROPERITES FROM TEMPLATE SECTION
                            Beams(M).SEC = GradeBeam
                            Select Case UnitSystBase.UnitSystem
                                Case 1
                                    Beams(M).Material.g = BinaryResources.GetDouble(286)
                                Case 2
                                    Beams(M).Material.g = BinaryResources.GetDouble(288)
                            End Select
                            Beams(M).IsSupportedOnFooting = 1
                            Beams(M).Sup_ColIndex1I = I
                            Beams(M).Sup_ColIndex1J = J
                            Beams(M).Sup_ColIndex1K = -1
                            Beams(M).Sup_ColIndex2I = I
                            Beams(M).Sup_ColIndex2J = J + 1
                            Beams(M).Sup_ColIndex2K = -1
                            If I = 0 Then
                                For K = 0 To NumDesStages
                                    Beams(M).SupType(0) = 0
                                    Beams(M).SupportFlagsI(0, K) = I
                                    Beams(M).SupportFlagsJ(0, K) = J
                                    Beams(M).SupportFlagsK(0, K) = 0
                                    Beams(M).SupIndex(0, K) = 3
                                    MM = 0
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).HasBeam(Beams(M).SupIndex(MM, K), K) = 1
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).BeamIndex(Beams(M).SupIndex(MM, K)) = M
                                Next K
                            ElseIf I = NumXCols Then
                                For K = 0 To NumDesStages
                                    Beams(M).SupType(0) = 0
                                    Beams(M).SupportFlagsI(0, K) = I - 1
                                    Beams(M).SupportFlagsJ(0, K) = J
                                    Beams(M).SupportFlagsK(0, K) = 0
                                    Beams(M).SupIndex(0, K) = 1
                                    MM = 0
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).HasBeam(Beams(M).SupIndex(MM, K), K) = 1
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).BeamIndex(Beams(M).SupIndex(MM, K)) = M
                                Next K
                            Else
                                For K = 0 To NumDesStages
                                    Beams(M).SupType(0) = 0
                                    Beams(M).SupportFlagsI(0, K) = I - 1
                                    Beams(M).SupportFlagsJ(0, K) = J
                                    Beams(M).SupportFlagsK(0, K) = 0
                                    Beams(M).SupIndex(0, K) = 1
                                    MM = 0
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).HasBeam(Beams(M).SupIndex(MM, K), K) = 1
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).BeamIndex(Beams(M).SupIndex(MM, K)) = M
                                    Beams(M).SupType(1) = 0
                                    Beams(M).SupportFlagsI(1, K) = I
                                    Beams(M).SupportFlagsJ(1, K) = J
                                    Beams(M).SupportFlagsK(1, K) = 0
                                    Beams(M).SupIndex(1, K) = 3
                                    MM = 1
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).HasBeam(Beams(M).SupIndex(MM, K), K) = 1
                                    Floors(Beams(M).SupportFlagsI(MM, K), Beams(M).SupportFlagsJ(MM, K), Beams(M).SupportFlagsK(MM, K)).BeamIndex(Beams(M).SupIndex(MM, K)) = M
                                Next K
                            End If
                        Next J
                    Next I
                Catch ex As Exception
                    ' Any failure in the grade beam block is shown in a message box, and the
                    ' remaining grade beams are not created. The method then carries on.
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ": Grade beams")
                End Try
                ' Marks every grade beam active in all stages.
                M = Beams.GetUpperBound(0)
                For I = 0 To M
                    For K = 0 To NumDesStages
                        Beams(I).IsActive(K) = 1
                    Next K
                Next I
            End If
            ' Upper-level beams sit under each slab from level 1 up to the roof level, using the
            ' same grid pattern as the grade beams but at level L. M continues after the grade
            ' beams when they exist, and starts again at −1 otherwise.
            If HasExteriorBeams Then
                If Not HasInteriorBeams Then
                    M = -1
                    ' NumTotFootings + 1 is the beam count per level. Example: 3 × 3 bays (24
                    ' beams per level, NumTotFootings = 23) and five storeys. With grade beams the
                    ' bound is 23 + 24 × 5 = 143, or 144 beams for six levels. Without them it is
                    ' 23 + 24 × 4 = 119, or 120 beams for five levels.
                    ReDim Preserve Beams(NumTotFootings + (NumTotFootings + 1) * (nFloors + nBasement - 1) + 0)
                Else
                    ReDim Preserve Beams(NumTotFootings + (NumTotFootings + 1) * (nFloors + nBasement) + 0)
                End If
                Try
                    For L = 1 To nFloors + nBasement
                        For I = 0 To NumXCols - 1
                            For J = 0 To NumYCols
                                M = M + 1
                                ' Here the end setbacks come from the centroid offsets of the
                                ' column section in the storey below.
                                Wbx = Columns(I, J, L - 1).SEC.CentroidX
                                Wby = Columns(I, J, L - 1).SEC.CentroidY
                                Try
                                    If J = 0 Or J = NumYCols Then
                                        Beams(M) = New Beam2
                                        Beams(M).Redim_ForStages(NumDesStages, 0 + EdgeBeamStages)
                                    Else
                                        Beams(M) = New Beam2
                                        Beams(M).Redim_ForStages(NumDesStages, 1 + InnerBeamStages)
                                    End If
                                    If J < NumYCols Then
                                        Beams(M).StartX = Floors(I, J, L).XCoords(0) - Wbx
                                        Beams(M).EndX = Floors(I, J, L).XCoords(1) + Wbx
                                        Beams(M).StartY = Floors(I, J, L).YCoords(0)
                                        Beams(M).EndY = Floors(I, J, L).YCoords(1)
                                        Beams(M).StartZ = Floors(I, J, L).Elevation - Floors(I, J, L).Height
                                        Beams(M).EndZ = Beams(M).StartZ
                                    Else
                                        Beams(M).StartX = Floors(I, NumYCols - 1, L).XCoords(3) - Wbx
                                        Beams(M).EndX = Floors(I, NumYCols - 1, L).XCoords(2) + Wbx
                                        Beams(M).StartY = Floors(I, NumYCols - 1, L).YCoords(3)
                                        Beams(M).EndY = Floors(I, NumYCols - 1, L).YCoords(2)
                                        Beams(M).StartZ = Floors(I, NumYCols - 1, L).Elevation - Floors(I, NumYCols - 1, L).Height
                                        Beams(M).EndZ = Beams(M).StartZ
                                    End If
                                    'ASSIGN SECTION MECHANICAL PROPERITES FROM TEMPLATE SECTION
                                    Beams(M).SEC = BeamSection
                                    ' Upper beams take BeamSection and BeamDENS, do not rest on
                                    ' footings, and end at the columns of storey L − 1.
                                    Beams(M).Material.g = BeamDENS
                                    Beams(M).IsSupportedOnFooting = 0
                                    Beams(M).Sup_ColIndex1I = I
                                    Beams(M).Sup_ColIndex1J = J
                                    Beams(M).Sup_ColIndex1K = L - 1
                                    Beams(M).Sup_ColIndex2I = I + 1
                                    Beams(M).Sup_ColIndex2J = J
                                    Beams(M).Sup_ColIndex2K = L - 1
                                    ' These are the same panel links as for the grade beams, but
                                    ' to the panels of level L.
                                    If J = 0 Then
                                        For K = 0 To NumDesStages
                                            Beams(M).SupType(0) = 0
                                            Beams(M).SupportFlagsI(0, K) = I
                                            Beams(M).SupportFlagsJ(0, K) = J
                                            Beams(M).SupportFlagsK(0, K) = L
                                            Beams(M).SupIndex(0, K) = 0
                                            MM = 0
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).HasBeam(Beams(M).SupIndex(0, K), K) = 1
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).BeamIndex(Beams(M).SupIndex(0, K)) = M
                                        Next K
                                    ElseIf J = NumYCols Then
                                        For K = 0 To NumDesStages
                                            Beams(M).SupType(0) = 0
                                            Beams(M).SupportFlagsI(0, K) = I
                                            Beams(M).SupportFlagsJ(0, K) = J - 1
                                            Beams(M).SupportFlagsK(0, K) = L
                                            Beams(M).SupIndex(0, K) = 2
                                            MM = 0
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).HasBeam(Beams(M).SupIndex(0, K), K) = 1
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).BeamIndex(Beams(M).SupIndex(0, K)) = M
                                        Next K
                                    Else
                                        For K = 0 To NumDesStages
                                            Beams(M).SupType(0) = 0
                                            Beams(M).SupportFlagsI(0, K) = I
                                            Beams(M).SupportFlagsJ(0, K) = J - 1
                                            Beams(M).SupportFlagsK(0, K) = L
                                            Beams(M).SupIndex(0, K) = 2
                                            MM = 0
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).HasBeam(Beams(M).SupIndex(0, K), K) = 1
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).BeamIndex(Beams(M).SupIndex(0, K)) = M
                                            Beams(M).SupType(1) = 0
                                            Beams(M).SupportFlagsI(1, K) = I
                                            Beams(M).SupportFlagsJ(1, K) = J
                                            Beams(M).SupportFlagsK(1, K) = L
                                            Beams(M).SupIndex(1, K) = 1
                                            MM = 1
                                            Floors(Beams(M).SupportFlagsI(1, K), Beams(M).SupportFlagsJ(1, K), Beams(M).SupportFlagsK(1, K)).HasBeam(Beams(M).SupIndex(1, K), K) = 1
                                            Floors(Beams(M).SupportFlagsI(1, K), Beams(M).SupportFlagsJ(1, K), Beams(M).SupportFlagsK(1, K)).BeamIndex(Beams(M).SupIndex(1, K)) = M
                                        Next K
                                    End If
                                Catch ex As Exception
                                    ' A failure on one beam is reported, and the loop continues
                                    ' with the next beam index, leaving that entry incomplete.
                                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ": Beams")
                                End Try
                            Next J
                        Next I
                        ' Builds the Y-direction beams of level L, mirroring the Y-direction grade
                        ' beams with edge slots 3 and 1.
                        For I = 0 To NumXCols
                            For J = 0 To NumYCols - 1
                                M = M + 1
                                Wbx = Columns(I, J, L - 1).SEC.CentroidX
                                Wby = Columns(I, J, L - 1).SEC.CentroidY
                                ' Each beam has its own Try, so a single failing beam does not
                                ' stop the rest of the level.
                                Try
                                    If I = 0 Or I = NumXCols Then
                                        Beams(M) = New Beam2
                                        Beams(M).Redim_ForStages(NumDesStages, 0 + EdgeBeamStages)
                                    Else
                                        Beams(M) = New Beam2
                                        Beams(M).Redim_ForStages(NumDesStages, 1 + InnerBeamStages)
                                    End If
                                    If I < NumXCols Then
                                        Beams(M).StartX = Floors(I, J, L).XCoords(0)
                                        Beams(M).EndX = Floors(I, J, L).XCoords(3)
                                        Beams(M).StartY = Floors(I, J, L).YCoords(0) + Wby
                                        Beams(M).EndY = Floors(I, J, L).YCoords(3) - Wby
                                        Beams(M).StartZ = Floors(I, J, L).Elevation - Floors(I, J, L).Height
                                        Beams(M).EndZ = Beams(M).StartZ
                                    Else
                                        Beams(M).StartX = Floors(NumXCols - 1, J, L).XCoords(1)
                                        Beams(M).EndX = Floors(NumXCols - 1, J, L).XCoords(2)
                                        Beams(M).StartY = Floors(NumXCols - 1, J, L).YCoords(1) + Wby
                                        Beams(M).EndY = Floors(NumXCols - 1, J, L).YCoords(2) - Wby
                                        Beams(M).StartZ = Floors(NumXCols - 1, J, L).Elevation - Floors(NumXCols - 1, J, L).Height
                                        Beams(M).EndZ = Beams(M).StartZ
                                    End If
                                    'ASSIGN SECTION MECHANICAL PROPERITES FROM TEMPLATE SECTION
                                    Beams(M).SEC = BeamSection
                                    Beams(M).Material.g = BeamDENS
                                    Beams(M).IsSupportedOnFooting = 0
                                    Beams(M).Sup_ColIndex1I = I
                                    Beams(M).Sup_ColIndex1J = J
                                    Beams(M).Sup_ColIndex1K = L - 1
                                    Beams(M).Sup_ColIndex2I = I
                                    Beams(M).Sup_ColIndex2J = J + 1
                                    Beams(M).Sup_ColIndex2K = L - 1
                                    If I = 0 Then
                                        For K = 0 To NumDesStages
                                            Beams(M).SupType(0) = 0
                                            Beams(M).SupportFlagsI(0, K) = I
                                            Beams(M).SupportFlagsJ(0, K) = J
                                            Beams(M).SupportFlagsK(0, K) = L
                                            Beams(M).SupIndex(0, K) = 3
                                            MM = 0
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).HasBeam(Beams(M).SupIndex(0, K), K) = 1
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).BeamIndex(Beams(M).SupIndex(0, K)) = M
                                        Next K
                                    ElseIf I = NumXCols Then
                                        For K = 0 To NumDesStages
                                            Beams(M).SupType(0) = 0
                                            Beams(M).SupportFlagsI(0, K) = I - 1
                                            Beams(M).SupportFlagsJ(0, K) = J
                                            Beams(M).SupportFlagsK(0, K) = L
                                            Beams(M).SupIndex(0, K) = 1
                                            MM = 0
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).HasBeam(Beams(M).SupIndex(0, K), K) = 1
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).BeamIndex(Beams(M).SupIndex(0, K)) = M
                                        Next K
                                    Else
                                        For K = 0 To NumDesStages
                                            Beams(M).SupType(0) = 0
                                            Beams(M).SupportFlagsI(0, K) = I - 1
                                            Beams(M).SupportFlagsJ(0, K) = J
                                            Beams(M).SupportFlagsK(0, K) = L
                                            Beams(M).SupIndex(0, K) = 1
                                            MM = 0
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).HasBeam(Beams(M).SupIndex(0, K), K) = 1
                                            Floors(Beams(M).SupportFlagsI(0, K), Beams(M).SupportFlagsJ(0, K), Beams(M).SupportFlagsK(0, K)).BeamIndex(Beams(M).SupIndex(0, K)) = M
                                            Beams(M).SupType(1) = 0
                                            Beams(M).SupportFlagsI(1, K) = I
                                            Beams(M).SupportFlagsJ(1, K) = J
                                            Beams(M).SupportFlagsK(1, K) = L
                                            Beams(M).SupIndex(1, K) = 3
                                            MM = 1
                                            Floors(Beams(M).SupportFlagsI(1, K), Beams(M).SupportFlagsJ(1, K), Beams(M).SupportFlagsK(1, K)).HasBeam(Beams(M).SupIndex(1, K), K) = 1
                                            Floors(Beams(M).SupportFlagsI(1, K), Beams(M).SupportFlagsJ(1, K), Beams(M).SupportFlagsK(1, K)).BeamIndex(Beams(M).SupIndex(1, K)) = M
                                        Next K
                                    End If
                                Catch ex As Exception
                                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ": Grade beams")
                                End Try
                            Next J
                        Next I
                    Next L
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ": Beams")
                End Try
                ' Marks every beam active in all stages.
                M = Beams.GetUpperBound(0)
                For I = 0 To M
                    For K = 0 To NumDesStages
                        Beams(I).IsActive(K) = 1
                    Next K
                Next I
            End If
            ' Walls is rebuilt from scratch and grown one entry at a time with ReDim Preserve. M
            ' holds the last filled index.
            M = -1
            Walls = Nothing
            Try
                ' Basement walls go only round the perimeter of each basement level. For each bay
                ' I, one wall goes on edge 0 of row J = 0 and one on edge 2 of row J = NumYCols −
                ' 1. Then, for each bay J, one goes on edge 3 of column I = 0 and one on edge 1 of
                ' column I = NumXCols − 1.
                If HasBasementWalls AndAlso nBasement > 0 Then
                    For L = 0 To nBasement - 1
                        For I = 0 To NumXCols - 1
                            M = M + 1
                            ReDim Preserve Walls(M)
                            Walls(M) = New Wall2(NumDesStages)
                            J = 0
                            Walls(M).StartX = Floors(I, J, L).XCoords(0)
                            Walls(M).EndX = Floors(I, J, L).XCoords(1)
                            Walls(M).StartY = Floors(I, J, L).YCoords(0)
                            Walls(M).EndY = Floors(I, J, L).YCoords(1)
                            Walls(M).BaseElevation = Floors(I, J, L).Elevation
                            Walls(M).IsLocationType = 2
                            Walls(M).Load_I = I
                            Walls(M).Load_J = J
                            Walls(M).Load_K = L
                            Walls(M).Load_Index = 0
                            Walls(M).LoadsType = 0
                            Walls(M).LoadBearingType = 1
                            ' The panel records which wall stands on that edge slot. HasWall is
                            ' set for every stage just below.
                            Floors(I, J, L).WallIndex(Walls(M).Load_Index) = M
                            ' The wall rises from its level's slab elevation to the underside of
                            ' the next level's slab. When the panel above has a beam on the same
                            ' edge in the final stage, the beam's CentroidY is also subtracted.
                            ' Example: a slab at 0 and a next slab at 3 with thickness 0.2 give
                            ' 2.8 with no beam, or 2.55 with a beam centroid of 0.25.
                            If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) = True Then
                                If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then
                                    Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Beams(Floors(I, J, L + 1).BeamIndex(Walls(M).Load_Index)).SEC.CentroidY - Floors(I, J, L).Elevation
                                End If
                            Else
                                Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Floors(I, J, L).Elevation
                            End If
                            ' The BasementWall template supplies thickness, type, material,
                            ' density, colour, eCrit and MatCritIndex.
                            BasementWall.CopyBuildingWallParameters(Walls(M), True)
                            For K = 0 To NumDesStages
                                Walls(M).IsActive(K) = 1
                                Floors(I, J, L).HasWall(Walls(M).Load_Index, K) = 1
                            Next K

                            ' This wall is on the opposite side of the same bay, running from
                            ' corner 3 to corner 2 of the last row.
                            M = M + 1
                            ReDim Preserve Walls(M)
                            Walls(M) = New Wall2(NumDesStages)
                            J = NumYCols - 1
                            Walls(M).StartX = Floors(I, J, L).XCoords(3)
                            Walls(M).EndX = Floors(I, J, L).XCoords(2)
                            Walls(M).StartY = Floors(I, J, L).YCoords(3)
                            Walls(M).EndY = Floors(I, J, L).YCoords(2)
                            Walls(M).BaseElevation = Floors(I, J, L).Elevation
                            Walls(M).IsLocationType = 2
                            Walls(M).Load_I = I
                            Walls(M).Load_J = J
                            Walls(M).Load_K = L
                            Walls(M).Load_Index = 2
                            Walls(M).LoadsType = 0
                            Walls(M).LoadBearingType = 1
                            Floors(I, J, L).WallIndex(Walls(M).Load_Index) = M
                            If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) = True Then
                                If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Beams(Floors(I, J, L + 1).BeamIndex(Walls(M).Load_Index)).SEC.CentroidY - Floors(I, J, L).Elevation
                            Else
                                Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Floors(I, J, L).Elevation
                            End If
                            BasementWall.CopyBuildingWallParameters(Walls(M), True)
                            For K = 0 To NumDesStages
                                Walls(M).IsActive(K) = 1
                                Floors(I, J, L).HasWall(Walls(M).Load_Index, K) = 1
                            Next K
                        Next I
                        ' These are the walls on the two X-end sides, running in Y for each bay J.
                        For J = 0 To NumYCols - 1
                            M = M + 1
                            ReDim Preserve Walls(M)
                            Walls(M) = New Wall2(NumDesStages)
                            I = 0
                            Walls(M).StartX = Floors(I, J, L).XCoords(0)
                            Walls(M).EndX = Floors(I, J, L).XCoords(3)
                            Walls(M).StartY = Floors(I, J, L).YCoords(0)
                            Walls(M).EndY = Floors(I, J, L).YCoords(3)
                            Walls(M).BaseElevation = Floors(I, J, L).Elevation
                            Walls(M).IsLocationType = 2
                            Walls(M).LoadBearingType = 1
                            Walls(M).Load_I = I
                            Walls(M).Load_J = J
                            Walls(M).Load_K = L
                            Walls(M).Load_Index = 3
                            Walls(M).LoadsType = 0
                            Floors(I, J, L).WallIndex(Walls(M).Load_Index) = M
                            If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) = True Then
                                If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Beams(Floors(I, J, L + 1).BeamIndex(Walls(M).Load_Index)).SEC.CentroidY - Floors(I, J, L).Elevation
                            Else
                                Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Floors(I, J, L).Elevation
                            End If
                            BasementWall.CopyBuildingWallParameters(Walls(M), True)
                            For K = 0 To NumDesStages
                                Walls(M).IsActive(K) = 1
                                Floors(I, J, L).HasWall(Walls(M).Load_Index, K) = 1
                            Next K
                            M = M + 1
                            ReDim Preserve Walls(M)
                            Walls(M) = New Wall2(NumDesStages)
                            I = NumXCols - 1
                            Walls(M).StartX = Floors(I, J, L).XCoords(1)
                            Walls(M).EndX = Floors(I, J, L).XCoords(2)
                            Walls(M).StartY = Floors(I, J, L).YCoords(1)
                            Walls(M).EndY = Floors(I, J, L).YCoords(2)
                            Walls(M).BaseElevation = Floors(I, J, L).Elevation
                            Walls(M).IsLocationType = 2
                            Walls(M).LoadBearingType = 1
                            Walls(M).Load_I = I
                            Walls(M).Load_J = J
                            Walls(M).Load_K = L
                            Walls(M).Load_Index = 1
                            Walls(M).LoadsType = 0
                            Floors(I, J, L).WallIndex(Walls(M).Load_Index) = M
                            If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then
                                If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then
                                    Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Beams(Floors(I, J, L + 1).BeamIndex(Walls(M).Load_Index)).SEC.CentroidY - Floors(I, J, L).Elevation
                                End If
                            Else
                                Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Floors(I, J, L).Elevation
                            End If
                            BasementWall.CopyBuildingWallParameters(Walls(M), True)
                            For K = 0 To NumDesStages
                                Walls(M).IsActive(K) = 1
                                Floors(I, J, L).HasWall(Walls(M).Load_Index, K) = 1
                            Next K
                        Next J
                    Next L
                End If
            Catch ex As Exception
                ' A single failure stops the remaining basement walls. Walls already added stay in
                ' place.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ": Basement wall")
            End Try
            'Assign exterior walls
            '*DONE WITH FOUNDATIONS AND BASEMENTS
            '*NOW ADD EXTERIOR AND INTERIOR WALL ASSIGNMENT
            '*EXTERIOR WALLS
            Try
                ' Numbering continues after any basement walls. GetUpperBound on a Walls still set
                ' to Nothing throws, which is taken to mean no walls yet, so M = −1.
                Try
                    M = Walls.GetUpperBound(0)
                Catch ex As Exception
                    M = -1
                End Try
                ' Exterior walls follow the same perimeter pattern on the above-grade storeys,
                ' nBasement to nFloors + nBasement − 1. The roof level gets none, because each
                ' wall takes its height from the level above. The location type is 1, and
                ' LoadBearingType comes from the ExteriorWall template.
                If HasExteriorWalls AndAlso nFloors > 0 Then
                    For L = nBasement To nFloors + nBasement - 1
                        For I = 0 To NumXCols - 1
                            M = M + 1
                            ReDim Preserve Walls(M)
                            Walls(M) = New Wall2(NumDesStages)
                            J = 0
                            Walls(M).StartX = Floors(I, J, L).XCoords(0)
                            Walls(M).EndX = Floors(I, J, L).XCoords(1)
                            Walls(M).StartY = Floors(I, J, L).YCoords(0)
                            Walls(M).EndY = Floors(I, J, L).YCoords(1)
                            Walls(M).BaseElevation = Floors(I, J, L).Elevation
                            Walls(M).IsLocationType = 1
                            Walls(M).LoadBearingType = ExteriorWall.LoadBearingType
                            Walls(M).Load_I = I
                            Walls(M).Load_J = J
                            Walls(M).Load_K = L
                            Walls(M).Load_Index = 0
                            Walls(M).LoadsType = 0
                            Floors(I, J, L).WallIndex(Walls(M).Load_Index) = M
                            If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then
                                If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Beams(Floors(I, J, L + 1).BeamIndex(Walls(M).Load_Index)).SEC.CentroidY - Floors(I, J, L).Elevation
                            Else
                                Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Floors(I, J, L).Elevation
                            End If
                            ' LoadBearingType was copied separately above, because this template
                            ' call does not transfer it.
                            ExteriorWall.CopyBuildingWallParameters(Walls(M), True)
                            For K = 0 To NumDesStages
                                Walls(M).IsActive(K) = 1
                                Floors(I, J, L).HasWall(Walls(M).Load_Index, K) = 1
                            Next K

                            M = M + 1
                            ReDim Preserve Walls(M)
                            Walls(M) = New Wall2(NumDesStages)
                            J = NumYCols - 1
                            Walls(M).StartX = Floors(I, J, L).XCoords(3)
                            Walls(M).EndX = Floors(I, J, L).XCoords(2)
                            Walls(M).StartY = Floors(I, J, L).YCoords(3)
                            Walls(M).EndY = Floors(I, J, L).YCoords(2)
                            Walls(M).BaseElevation = Floors(I, J, L).Elevation
                            Walls(M).IsLocationType = 1
                            Walls(M).LoadBearingType = ExteriorWall.LoadBearingType
                            Walls(M).Load_I = I
                            Walls(M).Load_J = J
                            Walls(M).Load_K = L
                            Walls(M).Load_Index = 2
                            Walls(M).LoadsType = 0
                            Floors(I, J, L).WallIndex(Walls(M).Load_Index) = M

                            If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then
                                If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Beams(Floors(I, J, L + 1).BeamIndex(Walls(M).Load_Index)).SEC.CentroidY - Floors(I, J, L).Elevation
                            Else
                                Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Floors(I, J, L).Elevation

                            End If
                            ExteriorWall.CopyBuildingWallParameters(Walls(M), True)
                            For K = 0 To NumDesStages
                                Walls(M).IsActive(K) = 1
                                Floors(I, J, L).HasWall(Walls(M).Load_Index, K) = 1
                            Next K
                        Next I
                        For J = 0 To NumYCols - 1
                            M = M + 1
                            ReDim Preserve Walls(M)
                            Walls(M) = New Wall2(NumDesStages)
                            I = 0
                            Walls(M).StartX = Floors(I, J, L).XCoords(0)
                            Walls(M).EndX = Floors(I, J, L).XCoords(3)
                            Walls(M).StartY = Floors(I, J, L).YCoords(0)
                            Walls(M).EndY = Floors(I, J, L).YCoords(3)
                            Walls(M).BaseElevation = Floors(I, J, L).Elevation
                            Walls(M).IsLocationType = 1
                            Walls(M).LoadBearingType = ExteriorWall.LoadBearingType
                            Walls(M).Load_I = I
                            Walls(M).Load_J = J
                            Walls(M).Load_K = L
                            Walls(M).Load_Index = 3
                            Walls(M).LoadsType = 0
                            Floors(I, J, L).WallIndex(Walls(M).Load_Index) = M
                            If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then
                                If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Beams(Floors(I, J, L + 1).BeamIndex(Walls(M).Load_Index)).SEC.CentroidY - Floors(I, J, L).Elevation
                            Else
                                Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Floors(I, J, L).Elevation

                            End If
                            ExteriorWall.CopyBuildingWallParameters(Walls(M), True)
                            For K = 0 To NumDesStages
                                Walls(M).IsActive(K) = 1
                                Floors(I, J, L).HasWall(Walls(M).Load_Index, K) = 1
                            Next K

                            M = M + 1
                            ReDim Preserve Walls(M)
                            Walls(M) = New Wall2(NumDesStages)
                            I = NumXCols - 1
                            Walls(M).StartX = Floors(I, J, L).XCoords(1)
                            Walls(M).EndX = Floors(I, J, L).XCoords(2)
                            Walls(M).StartY = Floors(I, J, L).YCoords(1)
                            Walls(M).EndY = Floors(I, J, L).YCoords(2)
                            Walls(M).BaseElevation = Floors(I, J, L).Elevation
                            Walls(M).IsLocationType = 1
                            Walls(M).LoadBearingType = ExteriorWall.LoadBearingType
                            Walls(M).Load_I = I
                            Walls(M).Load_J = J
                            Walls(M).Load_K = L
                            Walls(M).Load_Index = 1
                            Walls(M).LoadsType = 0
                            Floors(I, J, L).WallIndex(Walls(M).Load_Index) = M
                            If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then
                                If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Beams(Floors(I, J, L + 1).BeamIndex(Walls(M).Load_Index)).SEC.CentroidY - Floors(I, J, L).Elevation
                            Else
                                Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Floors(I, J, L).Elevation

                            End If
                            ExteriorWall.CopyBuildingWallParameters(Walls(M), True)
                            For K = 0 To NumDesStages
                                Walls(M).IsActive(K) = 1
                                Floors(I, J, L).HasWall(Walls(M).Load_Index, K) = 1
                            Next K

                        Next J
                    Next L
                End If
            Catch ex As Exception
                ' A failure stops the remaining exterior walls. Earlier walls stay in place.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ": Exterior walls")
            End Try
            Try
                Try
                    M = Walls.GetUpperBound(0)
                Catch ex As Exception
                    M = -1
                End Try
                ' Interior walls stand on every storey, basements included, but only along the
                ' inner grid lines. X-direction walls go on edge 0 of rows J = 1 to NumYCols − 1,
                ' and Y-direction walls on edge 3 of columns I = 1 to NumXCols − 1. Each wall is
                ' registered only with panel (I, J). A direction with a single bay gets no
                ' interior walls.
                If HasInteriorWalls AndAlso (nFloors + nBasement > 0) Then
                    For L = 0 To nFloors + nBasement - 1
                        For I = 0 To NumXCols - 1
                            If NumYCols > 1 Then
                                For J = 1 To NumYCols - 1
                                    M = M + 1
                                    ReDim Preserve Walls(M)
                                    Walls(M) = New Wall2(NumDesStages)
                                    Walls(M).StartX = Floors(I, J, L).XCoords(0)
                                    Walls(M).EndX = Floors(I, J, L).XCoords(1)
                                    Walls(M).StartY = Floors(I, J, L).YCoords(0)
                                    Walls(M).EndY = Floors(I, J, L).YCoords(1)
                                    Walls(M).BaseElevation = Floors(I, J, L).Elevation
                                    Walls(M).IsLocationType = 0
                                    Walls(M).LoadBearingType = 2
                                    Walls(M).Load_I = I
                                    Walls(M).Load_J = J
                                    Walls(M).Load_K = L
                                    Walls(M).Load_Index = 0
                                    Walls(M).LoadsType = 0
                                    Floors(I, J, L).WallIndex(Walls(M).Load_Index) = M
                                    If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then
                                        If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Beams(Floors(I, J, L + 1).BeamIndex(Walls(M).Load_Index)).SEC.CentroidY - Floors(I, J, L).Elevation
                                    Else
                                        Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Floors(I, J, L).Elevation

                                    End If
                                    ' The InteriorWall template supplies the shared properties.
                                    InteriorWall.CopyBuildingWallParameters(Walls(M), True)
                                    For K = 0 To NumDesStages
                                        Walls(M).IsActive(K) = 1
                                        Floors(I, J, L).HasWall(Walls(M).Load_Index, K) = 1
                                    Next K
                                Next J
                            End If
                        Next I
                        For J = 0 To NumYCols - 1
                            If NumXCols > 1 Then
                                For I = 1 To NumXCols - 1
                                    M = M + 1
                                    ReDim Preserve Walls(M)
                                    Walls(M) = New Wall2(NumDesStages)
                                    Walls(M).StartX = Floors(I, J, L).XCoords(0)
                                    Walls(M).EndX = Floors(I, J, L).XCoords(3)
                                    Walls(M).StartY = Floors(I, J, L).YCoords(0)
                                    Walls(M).EndY = Floors(I, J, L).YCoords(3)
                                    Walls(M).BaseElevation = Floors(I, J, L).Elevation
                                    Walls(M).IsLocationType = 0
                                    Walls(M).LoadBearingType = 2
                                    Walls(M).Load_I = I
                                    Walls(M).Load_J = J
                                    Walls(M).Load_K = L
                                    Walls(M).Load_Index = 3
                                    Walls(M).LoadsType = 0
                                    Floors(I, J, L).WallIndex(Walls(M).Load_Index) = M
                                    If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then
                                        If Floors(I, J, L + 1).HasBeam(Walls(M).Load_Index, NumDesStages) Then
                                            Walls(M).Height = Floors(I, J, L + 1).Elevation - Floors(I, J, L + 1).Height - Beams(Floors(I, J, L + 1).BeamIndex(Walls(M).Load_Index)).SEC.CentroidY - Floors(I, J, L).Elevation
                                        End If
                                    Else
                                        Walls(M).Height = Floors(I, J, L + 1).Elevation _
                         - Floors(I, J, L + 1).Height - Floors(I, J, L).Elevation
                                    End If
                                    InteriorWall.CopyBuildingWallParameters(Walls(M), True)
                                    For K = 0 To NumDesStages
                                        Walls(M).IsActive(K) = 1
                                        Floors(I, J, L).HasWall(Walls(M).Load_Index, K) = 1
                                    Next K
                                Next I
                            End If
                        Next J
                    Next L
                End If
            Catch ex As Exception
                ' A failure stops the remaining interior walls. Earlier walls stay in place.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ": Interior walls")
            End Try
            'Finished with assigning walls sections and materials
            ShortVersion = 1
            ' Everything above is built unrotated. At the end, X0, Y0 and THETA are handed to
            ' Rotate_BuildingItems, unless THETA equals the BinaryResources value it is compared
            ' with.
            If THETA <> BinaryResources.GetDouble(8) Then
                Call Rotate_BuildingItems(X0, Y0, THETA)
            End If
        End Sub
    End Class
End Module
